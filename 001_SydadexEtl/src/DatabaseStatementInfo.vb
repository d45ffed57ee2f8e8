Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Created by SydadexFile through reflection for DATABASE statements, so the (SydadexFile,
''' IStatement) constructor must keep this signature.
''' </summary>
<TipoCreate(InstructionType.DATABASE)>
Public Class DatabaseStatementInfo : Inherits StatementInfo
    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)
    End Sub

    Public Overrides ReadOnly Property Icon As Images16
        Get
            Return Images16.Database
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return "Database"
    End Function
End Class
