' Builds the script that creates a DevExpress dxDataGrid inside the display's div, using JSON
' options from DxDataGridConfigurationData. The options are assembled in this order: appearance
' flags, one column entry per DataTable column, a sum total for each numeric column, then the row
' data from DxDataSource.
Imports System.Text
Imports Sydadex.Sql

Public Class TableDisplay

    Inherits DxDisplay

    Public Overrides Function GetScript() As String
        Dim ret As New StringBuilder
        Dim opciones = Me.DxDataGridConfigurationData()
        ret.AppendLine("DevExpress.localization.locale(navigator.language);")
        ret.Append($"new DevExpress.ui.dxDataGrid(document.getElementById({Me.Id.EntrecomillaDoble}), {opciones.ToString().TabuladoTalCual.AddInitialAndFinalCrLf})".NoTranslate())
        Return ret.ToString
    End Function

    Private Function DxDataGridConfigurationData() As Text.Json.JsonElement
        Dim dt = Me.DataTable
        Dim optionsConfig As New Dictionary(Of String, Object)
        Dim appearance = New TableAppearanceElement() With {.AllowSorting = True, .ColumnAutoWidth = True, .FocusRow = True}
        appearance.AddConfigurationTo(optionsConfig)
        ' The list is attached under "columns" first, and the column entries are then added
        ' through the returned reference.
        Dim columnsConfig = optionsConfig.AddListOfDictionaries("columns")
        For Each dc In dt.DataColumns
            Dim dictionary = New Dictionary(Of String, Object)
            dictionary.AddIfNotNull("caption", dc.ColumnName)
            dictionary.AddIfNotNull("dataField", dc.ColumnName)
            dictionary.AddIfNotNull("format", dc.DxFormat())
            dictionary.AddIfNotNull("allowHeaderFiltering", True)
            dictionary.AddIfNotNull("allowSorting", True)
            columnsConfig.Add(dictionary)
        Next
        Dim summaryConfig = optionsConfig.AddDictionary("summary")
        Dim totalItemsConfig = summaryConfig.AddListOfDictionaries("totalItems")

        ' Only numeric columns get a footer total. With a string Name and a decimal Amount, only
        ' Amount is summed, shown through "{0}" using the column's own value format.
        For Each dc In dt.DataColumns
            If (dc.DataType.IsNumericType) Then
                Dim totalItemSettings = New Dictionary(Of String, Object) From {
                    {"column", dc.ColumnName},
                    {"summaryType", AggregationTypes.Sum.ToString.ToLower},
                    {"displayFormat", "{0}"},
                    {"alignment", Alignment.Right.ToString},
                    {"valueFormat", dc.DxFormat()}
                }
                totalItemsConfig.Add(totalItemSettings)
            End If
        Next

        ' Rows are added last, after columns and summary; the options are then serialized and
        ' parsed back into a JsonElement for GetScript.
        optionsConfig.Add("dataSource", Me.DxDataSource)
        Dim json = optionsConfig.JsonSerialize()
        Return json.ToJsonElement()
    End Function

End Class
