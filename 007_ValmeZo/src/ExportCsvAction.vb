Imports Sydadex.Sql

''' <summary>
''' Acción seleccionada en el diseñador de SydadexEtl, que ejecuta RenreVo.
''' Ejecuta una consulta y exporta sus resultados a un CSV
''' </summary>
<CategoryAttribute("Importación y exportación")>
<SDL("CSV")>
Public Class ExportCsvAction
    Inherits EngineAction
    Implements HiddenFeature

    Public Property Separator As Char = ","c
    Public Property FileName As String
    Public Property Query As IQueryStatement

    Sub New()
    End Sub

    Sub New(csv As ExportCsvStatement)
        ' The statement's separator replaces the default comma.
        Me.Separator = csv.Separator
        Me.FileName = csv.File
        Me.Query = csv.Query
    End Sub

#Region "TaskAction necessary to DO"

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim fileInfo = Me.FileName.ToFileInfo()
        Dim dt = GetDataTable(engine)
        ' The file is written only after the whole result is in memory. A failing query therefore
        ' leaves the file untouched.
        fileInfo.WriteText(dt.ToCSV(Separator))
        engine.WriteText(String.Format(Language.Literals.ExportFinishedParenthesesParameterRows, dt.Rows.Count))
    End Sub

    Public Function GetDataTable(engine As EngineContext) As DataTable
        Return Query.ExecuteQueryReturningAllRows(engine)
    End Function

#End Region

End Class
