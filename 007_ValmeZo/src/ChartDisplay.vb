' Builds the browser script that creates a DevExpress chart inside the display's div. GetScript
' chooses dxPieChart for the Pie subtype and dxChart for every other subtype, then embeds the JSON
' options from DxChartConfigurationData. The first DataTable column is the argument shared by all
' series, each later column becomes one series, and the rows come from DxDataSource in DxDisplay.
Imports Sydadex.Sql
Imports System.Text.Json

<SDL("CHART DISPLAY")>
Public Class ChartDisplay
    Inherits DxDisplay

    Public Property ChartType As ChartSerieSubtype

    Public Overrides Function GetScript() As String
        Dim ret As New Text.StringBuilder
        Dim opciones = DxChartConfigurationData()

        ' Only Pie changes the controller; other subtypes differ only through
        ' commonSeriesSettings.type.
        Dim dxControllerName = If(Me.ChartType = ChartSerieSubtype.Pie, "dxPieChart", "dxChart")

        ret.AppendLine("DevExpress.localization.locale(navigator.language);")
        ret.Append($"new DevExpress.viz.{dxControllerName}(document.getElementById({Me.Id.EntrecomillaDoble}), {opciones.ToString.TabuladoTalCual.AddInitialAndFinalCrLf})".NoTranslate)
        Return ret.ToString
    End Function

    Private Function DxChartConfigurationData() As JsonElement
        Dim dt = Me.DataTable
        Dim toolTipsConfiguration = New Dictionary(Of String, Object) From {{"enabled", True}, {"location", "edge"}}
        Dim argumentAxisConfiguration = New Dictionary(Of String, Object) From {{"type", "discrete"}}
        ' The first column supplies the argument values: for columns Month, Sales, Cost, the chart
        ' plots Sales and Cost against Month.
        Dim commonSeriesSettingsConfiguration = New Dictionary(Of String, Object) From {{"argumentField", dt.DataColumns.First.ColumnName}}
        ' The series type is the enum member name in lower case, so a member named Bar becomes
        ' "bar".
        commonSeriesSettingsConfiguration.Add("type", Me.ChartType.ToString.ToLower)
        Dim legendConfiguration = New Dictionary(Of String, Object) From {{"verticalAlignment", "top"}, {"horizontalAlignment", "right"}}
        Dim validSeries As New List(Of Dictionary(Of String, Object))
        With dt
            ' A table with a single column produces an empty series list.
            For Each dc In dt.DataColumns.Skip(1)
                validSeries.Add(New Dictionary(Of String, Object) From {{"valueField", dc.ColumnName}, {"name", dc.ColumnName}})
            Next
        End With
        Dim data = New Dictionary(Of String, Object) From {
            {"tooltip", toolTipsConfiguration},
            {"argumentAxis", argumentAxisConfiguration},
            {"commonSeriesSettings", commonSeriesSettingsConfiguration},
            {"legend", legendConfiguration},
            {"series", validSeries},
            {"dataSource", Me.DxDataSource}
        }
        ' The dictionary is serialized and parsed back into a JsonElement so GetScript can emit it
        ' as text.
        Return data.JsonSerialize.ToJsonElement
    End Function

End Class
