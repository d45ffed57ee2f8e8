' Finds fenced "data" blocks in markdown text and turns them into MarkdownPanel objects, which can
' also be written back as text. GetMarkdownPanels finds ``` or ::: blocks and keeps those whose
' first word is "data". It deserializes their content into an InfoStatement, and the MarkdownPanel
' constructor spreads the statement's elements into typed properties. A MarkdownPanel can build a
' DataPanel with its query. It can also pick a table or chart renderer for markdown or mail
' output, or be serialized again through FullMarkdown and GetMarkdownCode. Update refills it from
' an edited IPanel, so definitions round-trip between text and panel.
Imports System.Text
Imports Sydadex.Sql

Public MustInherit Class DefaultMarkdownTemplate
    Implements IMarkdownTemplate

    Public MustOverride Function GetMarkdown(match As TemplateMatch, engine As EngineContext) As String Implements IMarkdownTemplate.GetMarkdown

End Class

Public Class DataMarkdownTemplate
    Implements IMarkdownTemplate

    ''' <summary>
    ''' The first word a fenced block must have for GetMarkdownPanels to keep it.
    ''' </summary>
    Public Const DataKeyword As String = "data"

    Public Function GetMarkdown(match As TemplateMatch, engine As EngineContext) As String Implements IMarkdownTemplate.GetMarkdown
        Dim panel = GetMarkdownPanel(match)
        Dim devPanel = panel?.GetDevExpressPanel(engine)
        ' Content that does not deserialize gives Nothing here, and the ?. on the line above keeps
        ' the renderer lookup from failing before this check.
        If panel Is Nothing Then Throw New ArgumentNullException("panel")

        Dim res As String
        ' Mail output turns the renderer's Table into an HTML table. Other output uses the
        ' renderer's own markdown.
        If (engine.MarkdownOptions.IsMail) Then
            res = devPanel.Table.ToHtmlTable().ToString
        Else
            res = devPanel.GetMarkdown()

        End If
        Return res
    End Function


    ''' <summary>
    ''' Matches image syntax such as "![logo](img/a.png)": group 1 holds "logo" and group 2 holds
    ''' "img/a.png". Each match is wrapped with the full text in a MarkdownLink.
    ''' </summary>
    Public Shared Function GetMarkdownLinks(mdText As String) As List(Of MarkdownLink)
        Return mdText.Matches("\!\[([^\]]*)\]\(([^\)]*)\)", System.Text.RegularExpressions.RegexOptions.Singleline).
            Select(Function(m) New MarkdownLink(m, mdText)).ToList
    End Function

    Public Shared Function GetMarkdownPanels(mdText As String) As List(Of MarkdownPanel)

        ' Matches either a ::: pair or a ``` pair. Singleline lets .*? span lines, so each block
        ' ends at its first closing fence. Blocks whose first word is not "data" are dropped, and
        ' content that fails to deserialize gives Nothing, which SkipNulls removes.
        Return mdText.Matches("(:::(.*?):::|```(.*?)```)", System.Text.RegularExpressions.RegexOptions.Singleline).
            Select(Function(m) New With {.info = m,
                   .match = New TemplateMatch(m, mdText)}).
            Where(Function(r) r.match.FirstWord = DataKeyword).
            Select(Function(r) GetMarkdownPanel(r.match)).SkipNulls().ToList
    End Function

    Public Shared Function GetMarkdownPanel(match As TemplateMatch) As MarkdownPanel
        ' Passes the line number along so that Hash can tell apart identical blocks at different
        ' positions.
        Return GetMarkdownPanel(match.Content, match.LineNumber)
    End Function
    Public Shared Function GetMarkdownPanel(text As String, lineNumber As Integer) As MarkdownPanel

        ' Unparseable content gives Nothing rather than an exception, so callers skip the block.
        Dim stm = text.TrySydadexDeserialize(Of InfoStatement)
        If stm Is Nothing Then Return Nothing

        Return New MarkdownPanel(stm) With {.OriginalContent = text, .LineNumber = lineNumber}

    End Function


End Class


''' <summary>
''' Holds one panel definition as typed elements, which can be built from an InfoStatement, from an
''' edited IPanel, or set empty.
''' </summary>
Public Class MarkdownPanel

    Public Property LineNumber As Integer

    Public Property OriginalContent As String

    Public Property CatalogLocation As CatalogLocationElement
    Public Property Columns As IEnumerable(Of DataColumnElement)
    Public Property Filters As IEnumerable(Of FilterElement)
    Public Property FinalFilter As FinalFilterElement
    Public Property SearchOptions As TableSearchOptions
    Public Property TableAppearance As TableAppearanceElement

    Public Property Chart As ChartElement
    Public Property Appearance As ChartAppearance
    Public Property Legend As ChartLegend
    Public Property Header As ChartHeader

    Public Property ArgumentAxis As ArgumentAxis
    Public Property MeasureAxis As MeasureAxis
    Public Property SecondaryMeasureAxis As MeasureAxis

    Public Sub New()

    End Sub

    Public Property Type As MarkdownPanelType

    Public Sub New(stm As InfoStatement)

        ' Reads the Type property from the statement, with Table passed to ToEnum as the default.
        Me.Type = stm.GetProperty(Of String)(NameOf(Type)).ToEnum(MarkdownPanelType.Table)
        Dim elements = stm.Elements.EmptyIfNull()
        ' SingleOrDefault throws if the statement holds two elements of the same type. Columns and
        ' filters are lists, so they may repeat.
        Me.CatalogLocation = elements.OfType(Of CatalogLocationElement)().SingleOrDefault()
        Me.Chart = elements.OfType(Of ChartElement)().SingleOrDefault()
        Me.Columns = elements.OfType(Of DataColumnElement)().ToList()
        Me.Filters = elements.OfType(Of FilterElement)().ToList()
        Me.FinalFilter = elements.OfType(Of FinalFilterElement)().SingleOrDefault()
        Me.SearchOptions = elements.OfType(Of TableSearchOptions).SingleOrDefault()
        Me.TableAppearance = elements.OfType(Of TableAppearanceElement).SingleOrDefault()
        Me.Appearance = elements.OfType(Of ChartAppearance)().SingleOrDefault()
        Me.Header = elements.OfType(Of ChartHeader)().SingleOrDefault()
        Me.Legend = elements.OfType(Of ChartLegend)().SingleOrDefault()

        Me.ArgumentAxis = elements.OfType(Of ArgumentAxis)().SingleOrDefault()
        ' The first measure axis is primary and the second becomes secondary with IsPrimary
        ' cleared. Any further axes are ignored.
        Me.MeasureAxis = elements.OfType(Of MeasureAxis)().FirstOrDefault()
        Me.SecondaryMeasureAxis = elements.OfType(Of MeasureAxis)().Skip(1).FirstOrDefault()
        If Me.SecondaryMeasureAxis IsNot Nothing Then
            Me.SecondaryMeasureAxis.IsPrimary = False
        End If

        ' A statement without search options gets defaults with column search off, so a parsed
        ' panel never has Nothing here.
        If Me.SearchOptions Is Nothing Then
            Me.SearchOptions = New TableSearchOptions() With {.AllowColumnSearch = False}
        End If
    End Sub

    Public Sub New(panel As IPanel)
        Me.Update(panel)
    End Sub

    ''' <summary>
    ''' A table panel clears Chart, so GetDevExpressPanel and ToDataPanel treat it as a table, but
    ''' the chart settings are kept. A chart panel creates Chart if needed and sets its type.
    ''' Columns, filters and the final filter are always rebuilt from the panel's query.
    ''' </summary>
    Public Sub Update(panel As IPanel)
        If panel.Type = PanelType.Table Then
            Me.Type = MarkdownPanelType.Table
            Me.Chart = Nothing
            Me.SearchOptions = panel.TableOptions.SearchOptions
            Me.TableAppearance = panel.TableOptions.Appearance
        Else
            Me.Type = MarkdownPanelType.Chart
            With Me.Chart.SetIfNull()
                .ChartType = panel.Type.ToChartSerieSubtype()
            End With
            Me.Appearance = panel.ChartOptions.Appearance
            Me.Header = panel.ChartOptions.Header
            Me.Legend = panel.ChartOptions.Legend
            Me.ArgumentAxis = panel.ChartOptions.ArgumentAxis
            Me.MeasureAxis = panel.ChartOptions.MeasureAxis
            Me.SecondaryMeasureAxis = panel.ChartOptions.SecondaryMeasureAxis
        End If
        Dim consulta = panel.PanelQuery
        ' The column alias becomes the element name and the expression becomes its value.
        ' ChartType stays Nothing when the column has no serie type.
        Me.Columns = consulta.Columns.Select(
            Function(column)
                Return New DataColumnElement With {.Name = column.Alias,
                                                   .Value = column.Expression,
                                                   .FilterType = column.FilterType,
                                                   .Filters = column.Filters,
                                                   .Visible = column.IsVisible,
                                                   .SecondaryAxis = column.ChartShowOnSecondaryAxis,
                                                   .Alignment = column.Alignment,
                                                   .Format = column.Format?.DisplayFormat,
                                                   .SummaryType = column.AggregationFunction,
                                                   .Stack = column.ChartStack,
                                                   .AllowHeaderFiltering = column.AllowHeaderFiltering,
                                                   .ChartType = If(column.ChartSerieType = Nothing, CType(Nothing, ChartSerieSubtype?), column.ChartSerieType.ToChartSerieSubtype()),
                                                   .OrderByPosition = column.OrderByPosition,
                                                   .IsDescending = column.IsDescending}
            End Function).ToList()

        ' Only predicates of type Predicate are kept, each turned back into expression text.
        Me.Filters = consulta.Predicates.EmptyIfNull().OfType(Of Predicate).
            Select(Function(pred) New FilterElement With {.Value = pred.RenreVo.ToExpression(Nothing)}).ToList

        ' Resets FinalFilter to Nothing when the query has none, so an earlier filter does not
        ' linger.
        Dim finalFilterElement As FinalFilterElement = Nothing
        If consulta.FinalFilter IsNot Nothing Then
            finalFilterElement = New FinalFilterElement With {.Name = consulta.FinalFilter.Name, .Value = consulta.FinalFilter.Expression}
        End If
        Me.FinalFilter = finalFilterElement

    End Sub

    ''' <summary>
    ''' Builds a new dashboard, report and sheet on the catalog and fills a fresh query from the
    ''' columns, filters and final filter. The panel type changes only when Chart is set. Otherwise
    ''' it keeps the default from NuevoPanel, and the header title becomes the panel name.
    ''' </summary>
    Public Function ToDataPanel(cat As ICommonCatalog) As DataPanel
        Dim sheet = New Dashboard With {.Catalogo = cat}.NewReport().NewSheet()
        Dim consulta = New Query With {.Catalog = cat}
        For Each col In Me.Columns.EmptyIfNull()
            consulta.Columns.Add(New QueryColumn(consulta, col))
        Next
        consulta.Cast(Of IQuery).Predicates = Me.Filters.EmptyIfNull().Select(Function(f) New Predicate(f.Value)).ToList()

        If Me.FinalFilter IsNot Nothing Then
            consulta.FinalFilter = New FinalFilter(Me.FinalFilter.Value) With {.Name = Me.FinalFilter.Name}
        End If

        Dim panel = sheet.NuevoPanel()
        panel.Consulta = consulta
        panel.Name = Me.Header?.Title
        panel.TableOptions.Appearance = TableAppearance
        panel.TableOptions.SearchOptions = Me.SearchOptions
        panel.ChartOptions.Appearance = Me.Appearance
        panel.ChartOptions.ArgumentAxis = Me.ArgumentAxis
        panel.ChartOptions.MeasureAxis = Me.MeasureAxis
        panel.ChartOptions.SecondaryMeasureAxis = Me.SecondaryMeasureAxis
        panel.ChartOptions.Legend = Me.Legend
        panel.ChartOptions.Header = Me.Header
        If Me.Chart IsNot Nothing Then
            panel.Type = Me.Chart.ChartType.PanelType()
        End If

        Return panel
    End Function

    ''' <summary>
    ''' Builds a new data panel on every call.
    ''' </summary>
    Public Function GetRenreVo(cat As ICatalog) As String
        Return (ToDataPanel(cat).RenreVo)
    End Function

    ''' <summary>
    ''' Writes the INFO line with Type, then each non-null element on its own line in a fixed order:
    ''' single elements, then columns, then filters. The InfoStatement constructor reads this text
    ''' back.
    ''' </summary>
    Public ReadOnly Property FullMarkdown As String
        Get
            Dim result As New StringBuilder
            result.AppendLine($"INFO(Type='{Type.ToString}')".NoTranslate)
            For Each elem As IInfoElement In {CatalogLocation,
                                              Chart,
                                              TableAppearance,
                            SearchOptions,
                                          Me.Appearance, Me.Header, Me.Legend, Me.ArgumentAxis, Me.MeasureAxis, Me.SecondaryMeasureAxis, Me.FinalFilter}.
                          Concat(Me.Columns.EmptyIfNull()).
                          Concat(Me.Filters.EmptyIfNull()).SkipNulls()
                result.AppendLine(elem.
                    SydadexSerialize.EnUnaLinea)
            Next
            Return result.ToString()
        End Get
    End Property

    Public ReadOnly Property Hash As String
        Get
            Dim id As String = FullMarkdown + LineNumber.ToString

            Return $"item{id.MD5.Left(5)}".NoTranslate
        End Get
    End Property

    Public Function GetMarkdownCode() As String

        Dim builder As New StringBuilder
        ' Opens with "``` data" so that GetMarkdownPanels finds the block again. Trimming trailing
        ' whitespace puts the closing fence right after the last element.
        builder.AppendLine("``` data")

        builder.AppendLine(FullMarkdown.TrimEndWhitespaces)
        builder.AppendLine("```")

        Return builder.ToString
    End Function
    Public Function GetDevExpressPanel(engine As EngineContext) As DevExpressPanel
        ' Uses the chart renderer when Chart is set and the table renderer otherwise. If engine is
        ' Nothing, Nothing is passed as the options.
        Return If(Chart IsNot Nothing, CType(New DevExpressChart(Me, engine?.MarkdownOptions, engine), DevExpressPanel), New DevExpressTable(Me, engine?.MarkdownOptions, engine))

    End Function

End Class
