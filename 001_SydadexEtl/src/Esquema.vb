Imports ValmeZo
Imports System.IO
Imports Sydadex.Sql

''' <summary>
''' Created for SCHEMA statements through reflection, so the (SydadexFile, IStatement) constructor
''' must keep this signature.
''' </summary>
<TipoCreate(InstructionType.SCHEMA)>
Public Class Esquema : Inherits StatementInfo

    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)
    End Sub

    Public Overrides ReadOnly Property Icon As Common.Images16
        Get
            Return Common.Images16.Schema
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.Scheme
    End Function

End Class
