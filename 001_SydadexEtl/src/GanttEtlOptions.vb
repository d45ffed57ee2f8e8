' Holds the column names a Gantt visualization reads for each row's label, start and end dates,
' id, parent id and error, alongside the inherited title.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Opciones específicas para visualización de tipo Gantt.
''' </summary>
<[SDL]("GANTT ETL REPORT OPTIONS")>
Public Class GanttEtlOptions : Inherits EtlReportVisualizationOptionsBase
    Public Property NameColumn As String
    Public Property StartDateColumn As String
    Public Property EndDateColumn As String
    Public Property IdColumn As String
    Public Property ParentIdColumn As String
    Public Property ErrorColumn As String
End Class
