Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A BULK statement: it creates the table it fills, so the project lists that table too.
''' </summary>
<TipoCreate(InstructionType.CreateBulk)>
Public Class BulkInstruction
    Inherits StatementInfo

    Public Sub New(file As SydadexFile, bulk As IStatement)
        MyBase.New(file, bulk)
    End Sub

    Public Overrides Function GetInstructionType() As String
        Return "Bulk"
    End Function
End Class
