Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Created by SydadexFile through reflection for FUNCTION statements, so the (SydadexFile,
''' IStatement) constructor must keep this signature.
''' </summary>
<TipoCreate(InstructionType.FUNCTION)>
Public Class FunctionStatementInfo
    Inherits StatementInfo

    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)

    End Sub

    Public Overrides ReadOnly Property Icon As Images16
        Get
            Return Images16.Function
        End Get
    End Property

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals._Function
    End Function
End Class
