' Holds one model-defining statement with its file path, model name, descriptions and position;
' ModelStatementsCronoView.Models creates these records.
Imports Sydadex.Sql

Public NotInheritable Class ProjectModel
    Public Property Path As String
    Public Property Statement As IStatement
    Public Property Name As String
    Public Property LoadType As String
    Public Property StatementType As String
    Public Property ProcedureName As String
    Public Property Line As Int32?
    Public Property ColumnsCount As Int32
End Class
