' Base for DevExpress widgets embedded in generated markdown. The constructor gives the panel a
' short hashed id, runs the source query and wraps each display column in a DevExpressColumn.
' Derived classes build the widget options in GetJson, which GetScript turns into a JavaScript
' call that creates the DxType widget. HtmlElements emits a placeholder div followed by that
' script. CreateData walks the table in sorted order and turns each row into a dictionary keyed by
' column name; in mail mode DisplayElement returns the table as plain HTML instead.
Imports System.Text
Imports System.Text.Json
Imports System.Xml.Linq
Imports Sydadex.Sql

Public MustInherit Class DevExpressPanel
    Implements IDisplay
    ''' <summary>
    ''' Extra field in each row dictionary holding the row's position in sorted order. Column names
    ''' must differ from it, because Dictionary.Add throws on a repeated key.
    ''' </summary>
    Public Const Key As String = "_Key"

    Protected Columns As List(Of DevExpressColumn)

    Public MustOverride ReadOnly Property GetJson() As JsonElement Implements IDisplay.GetJson
    Public Const DevExpressLocalization As String = "DevExpress.localization.locale(navigator.language);"

    Public MustOverride Function UpdateCode() As String

    Public Property IsMail As Boolean Implements IDisplay.IsMail
    Public Property Table As DataTable Implements IDisplay.Table

    Private Sub Execute(engine As EngineContext)
        Columns = DisplayAppearance.Columns.Select(Function(c) New DevExpressColumn(c, engine)).ToList
        ' Each selection on the engine's stack becomes one condition, with its RenreVo joined by
        ' AND. EmptyIfNull gives no conditions when there is no stack.
        Dim w = (engine?.SelectionStack).EmptyIfNull().Select(Function(sel) sel.RenreVo.JoinAND)
        Table = Source.ExecuteQuery(w, engine)
        Table.UpdateExtendedPropertiesFrom(DisplayAppearance.Columns)
    End Sub

    Private ReadOnly Property DxType As String
        Get
            ' Table maps to the grid widget. Chart types map to the pie chart when their subtype
            ' is a pie and to the general chart otherwise, and any other panel type throws.
            Select Case DisplayAppearance.PanelType
                Case PanelType.Table
                    Return "ui.dxDataGrid"
                Case Else
                    If DisplayAppearance.PanelType.EsGrafico Then
                        Dim tipo = DisplayAppearance.PanelType.ToChartSerieSubtype
                        If tipo.IsPie Then
                            Return "viz.dxPieChart"
                        End If
                        Return "viz.dxChart"
                    End If
                    Throw New NotImplementedException
            End Select
        End Get
    End Property

    Public ReadOnly Property Id As String
    Public ReadOnly Property Source As IDisplaySource Implements IDisplay.Source
    Public ReadOnly Property DisplayAppearance As DisplayAppearance
        Get
            Return Source.Appearance
        End Get
    End Property

    Public Property AlternativeText As String Implements IDisplay.AlternativeText
    Public Property MarkdownOptions As MarkdownOptions

    Public Sub New(source As IDisplaySource, opt As MarkdownOptions, engine As EngineContext)
        MarkdownOptions = opt
        If opt IsNot Nothing Then
            ' Counting before the id is built gives every panel created with the same options a
            ' different hash input, even when they share a source.
            opt.DisplayCreatedCount += 1
        End If
        _Source = source
        Dim luid As String = $"{engine.CreatingMarkDownFilename}-{source.Guid}-{opt?.DisplayCreatedCount}"
        ' The id is "item" plus the first five characters of the MD5 of the file name, source Guid
        ' and count.
        _Id = NoTranslate($"item{luid.MD5.Left(5)}")
        ' Must run last, because Execute reads DisplayAppearance through Source, which is only set
        ' above.
        Execute(engine)
    End Sub

    Public Function CreateData(key As Integer, row As DataRow) As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)
        dic.Add(DevExpressPanel.Key, key)
        For Each col In Columns
            Dim v As Object = row(col.ColumnName)
            Dim lovSort As String = col.SortColumnName
            ' DBNull becomes Nothing, so the row carries Nothing rather than a DBNull object.
            If v Is DBNull.Value Then
                v = Nothing
            End If
            dic.Add(col.ColumnName, v)
            If lovSort IsNot Nothing Then
                Dim index = col.LOV?.IndexOf(v)
                If index IsNot Nothing Then
                    dic.Add(col.SortColumnName, index)
                End If
            End If
        Next
        Return dic
    End Function

    Protected Sub AddJsonData(dic As Dictionary(Of String, Object))
        ' Rows are embedded only when there are no page variables. When MarkdownOptions is
        ' Nothing, the null-conditional makes the test Nothing, which If treats as false, so the
        ' data is still added.
        If Not MarkdownOptions?.PageVariables.IsNullOrEmpty Then
            Exit Sub
        End If
        Dim dataSource = CreateData.ToList
        dic.Add("dataSource", dataSource)
    End Sub

    Public ReadOnly Property DisplayElement As XElement Implements IDisplay.DisplayElement
        Get
            If IsMail Then
                Return Table.ToHtmlTable
            End If
            Dim item = <Display></Display>
            item.AddAttribute("alt", AlternativeText.EmptyIfNull)
            Dim itemId As String = Me.Id
            Dim dataFn As String = NoTranslate($"data_{itemId}.json")
            item.AddAttribute("id", itemId)
            item.AddAttribute("data", dataFn)
            ' Keeps the last part of DxType, for example "dxDataGrid" from "ui.dxDataGrid".
            item.AddAttribute("type", DxType.Split(".").Last)
            Return item
        End Get
    End Property

    ''' <summary>
    ''' The panel as markdown: its HTML elements (markdown keeps inline HTML), one per line.
    ''' </summary>
    Public Function GetMarkdown() As String
        Return String.Join(vbCrLf, HtmlElements.Select(Function(e) e.ToString))
    End Function

    Public Function GetScript() As String
        Dim scripts As New StringBuilder
        Dim json = GetJson
        Dim type = DxType
        scripts.AppendLine(DevExpressLocalization)
        ' Builds a call of the form new DevExpress.{DxType}(document.getElementById(...),
        ' {options}), which mounts the widget on the element carrying this Id.
        scripts.Append(NoTranslate($"new DevExpress.{type}(document.getElementById({Id.EntrecomillaDoble}), {json.ToString.TabuladoTalCual.AddInitialAndFinalCrLf})"))
        Return scripts.ToString

    End Function

    Public Overridable Iterator Function CreateData() As IEnumerable(Of Dictionary(Of String, Object))
        Dim row As Integer = 0
        ' Keys count 0, 1, 2 … in sorted order, so _Key follows the display order rather than the
        ' table's own row order.
        For Each r In Table.SortedDataRows(DisplayAppearance.Columns.Cast(Of IDisplayColumn).ToList)
            Yield CreateData(row, r)
            row += 1
        Next

    End Function

    Public ReadOnly Iterator Property HtmlElements As IEnumerable(Of XElement) Implements IDisplay.HtmlElements
        Get

            Dim po = <div></div>
            ' The empty text node stops the div from serializing as a self-closing <div />, which
            ' HTML does not treat as closed.
            po.Add("")
            po.AddAttribute("id", Id)
            Yield po
            ' The script comes after the div, so the element it looks up by Id is already in the
            ' page.
            Yield New XScript(GetScript)
        End Get
    End Property

End Class
