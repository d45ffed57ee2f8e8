' Lists a file's ETL and LOAD statements as one kind, whose type text is ValmeZo's Load literal.
Imports ValmeZo
Imports Sydadex.Sql

<TipoCreate(InstructionType.Etl, InstructionType.Load)>
Public Class LoadStatementInfo
    Inherits StatementInfo

    Public Sub New(file As SydadexFile, load As IStatement)
        MyBase.New(file, load)
    End Sub

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.Load
    End Function
End Class
