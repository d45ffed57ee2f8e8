' Builds the dxDataGrid options for a table panel as one dictionary and serializes it to a
' JsonElement. The dictionary holds appearance settings, one entry per visible column, and an
' optional search panel, header filter, filter row and total summaries, followed by the row data.
' Appearance and search options fall back to defaults when the display defines none. Per-column
' values come from DevExpressColumn, and AddJsonData in the base class appends the rows last.
Imports System.Text.Json
Imports Sydadex.Sql

Public Class DevExpressTable
    Inherits DevExpressPanel

    Private DefaultAppearance As New TableAppearanceElement

    Public Sub New(source As IDisplaySource, opt As MarkdownOptions, engine As EngineContext)
        MyBase.New(source, opt, engine)
    End Sub

    Public Overrides Function UpdateCode() As String
        Return NoTranslate("$('#*').dxDataGrid(data.*);")
    End Function

    Public Overrides ReadOnly Property GetJson As JsonElement
        Get
            Dim appearance = DisplayAppearance.TableOptions.Appearance.IfIsNull(DefaultAppearance)
            Dim searchOptions = DisplayAppearance.TableOptions.SearchOptions.IfIsNull(New TableSearchOptions)
            Dim json As New Dictionary(Of String, Object)
            appearance.AddConfigurationTo(json)
            ' When every column allows header filtering, the grid-level headerFilter covers them
            ' all and no per-column flag is written. Only a mixed set writes allowHeaderFiltering
            ' on each column.
            Dim filterColumns = DisplayAppearance.Columns.All(Function(c) c.AllowHeaderFiltering)
            Dim dxColumns = json.AddListOfDictionaries("columns")
            For Each col In VisibleColumns
                Dim dxCol As New Dictionary(Of String, Object)
                ' Caption and dataField both use the field name, so the header shows the raw
                ' column name.
                dxCol.AddIfNotNull("caption", col.ColumnName)
                dxCol.AddIfNotNull("dataField", col.ColumnName)
                dxCol.AddIfNotNull("calculateSortValue", col.SortColumnName)
                dxCol.AddIfNotNull("alignment", col.Alignment)
                dxCol.AddIfNotNull("format", col.Format)
                If searchOptions.AllowColumnFiltering AndAlso Not filterColumns Then
                    dxCol.AddIfNotNull("allowHeaderFiltering", col.AllowHeaderFiltering)
                End If
                dxCol.AddIfNotNull("allowSorting", col.AllowSorting)
                dxCol.AddIfNotNull("sortIndex", col.SortIndex)
                dxCol.AddIfNotNull("sortOrder", col.SortOrder)
                dxColumns.Add(dxCol)
            Next
            If searchOptions.SearchPanelVisible Then
                Dim searchPanel = json.AddDictionary("searchPanel")
                searchPanel.Add("visible", searchOptions.SearchPanelVisible)
                searchPanel.Add("width", searchOptions.Width)
                searchPanel.Add("placeholder", searchOptions.Text)
            End If

            If searchOptions.AllowColumnFiltering Then
                Dim headerFilter = json.AddDictionary("headerFilter")
                headerFilter.Add("visible", True)
            End If
            If searchOptions.AllowColumnSearch Then
                Dim filterRow = json.AddDictionary("filterRow")
                filterRow.Add("visible", True)
                filterRow.Add("applyFilter", "auto")
            End If
            ' HasSummary counts hidden columns too, while the loop below adds only visible ones.
            ' If only a hidden column has an aggregation, summary is written with an empty
            ' totalItems list.
            If HasSummary Then
                Dim summary = json.AddDictionary("summary")
                Dim totalItems = summary.AddListOfDictionaries("totalItems")
                For Each col In VisibleColumns
                    If col.HasSummary Then
                        Dim dxColSummary As New Dictionary(Of String, Object)
                        dxColSummary.Add("column", col.ColumnName)
                        dxColSummary.Add("summaryType", col.Summary)
                        ' The "{0}" format shows only the value, with no summary-type label.
                        dxColSummary.Add("displayFormat", "{0}")
                        dxColSummary.AddIfNotNull("alignment", col.Alignment)
                        dxColSummary.AddIfNotNull("valueFormat", col.Format)
                        totalItems.Add(dxColSummary)
                    End If
                Next
            End If

            ' Data goes in last, and AddJsonData leaves it out when page variables are set.
            AddJsonData(json)

            Return json.JsonSerialize.ToJsonElement
        End Get
    End Property

    Public ReadOnly Property VisibleColumns As IEnumerable(Of DevExpressColumn)
        Get
            Return Columns.Where(Function(c) c.Visible)
        End Get
    End Property

    Public ReadOnly Property HasSummary As Boolean
        Get
            Return Columns.Any(Function(c) c.HasSummary)
        End Get
    End Property

End Class
