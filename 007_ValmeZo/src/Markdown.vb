' Renders a markdown part whose optional header line starts with "|||" and is parsed as a
' COLLECTION statement into layout elements. The content has its {{...}} expressions evaluated, is
' transformed from markdown into XElements and, when a header exists, is wrapped in a div built
' from the header's first ITEM element. ContainerElement and ItemElement each turn their
' properties into a div with inline CSS, a grid container and a grid cell respectively.
Imports System.Text.RegularExpressions
Imports Sydadex.Sql

Public Class MarkdownPart

    Public Property Header As String
    Public Property Content As String

    Public Property Parent As ContainerElement

    ''' <summary>
    ''' Holds the parsed header elements, filled on the first read of Elements; a later change to
    ''' Header does not refill it.
    ''' </summary>
    Private _Elements As IEnumerable(Of IInfoElement)
    Public ReadOnly Property Elements As IEnumerable(Of IInfoElement)
        Get
            ' With no header there are no elements, so IsContainer is False and GetXElements
            ' returns the content without a wrapper.
            If Header Is Nothing Then Return New IInfoElement() {}
            If _Elements Is Nothing Then
                ' ReadElements returns Nothing for a line it cannot parse, and EmptyIfNull turns
                ' that into an empty list instead of a failure.
                _Elements = ReadElements(Header).EmptyIfNull.ToList
            End If
            Return _Elements
        End Get
    End Property

    Public ReadOnly Property IsContainer As Boolean
        Get
            Return ContainerElement IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ContainerElement As ContainerElement
        Get
            ' SingleOrDefault throws when the header declares more than one CONTAINER element.
            Return Elements.OfType(Of ContainerElement).SingleOrDefault()
        End Get
    End Property

    Friend ReadOnly Property CreateDivItem As XElement
        Get
            ' Only the first ITEM element is used; a header with only a CONTAINER still gets a
            ' plain empty div.
            Dim itemElement = Elements.OfType(Of ItemElement).FirstOrDefault
            If itemElement Is Nothing Then Return New XElement("div", "")
            Return itemElement.DivItem
        End Get
    End Property

    Public Function GetXElements(engine As EngineContext) As IEnumerable(Of XElement)
        Dim contentElements As IEnumerable(Of XElement)
        Try
            ' Any failure in interpolation, the markdown transform or the XElement conversion
            ' becomes an error element in place of the content, so the part still renders.
            contentElements = GetContentAfterInterpolation(engine).MarkDownTransform().ToXElements()
        Catch ex As Exception
            contentElements = New XElement() {ex.XElementMessage()}
        End Try
        If Header Is Nothing Then
            Return contentElements
        Else
            ' CreateDivItem builds a new div on every call, so the content is added to a fresh
            ' element each time.
            Dim divItem = CreateDivItem
            divItem.Add(contentElements)
            Return {divItem}
        End If
    End Function

    Public Shared Function IsValidMarkdownPartHeader(line As String) As Boolean
        Return ReadElements(line) IsNot Nothing
    End Function

    Public Shared Function ReadElements(line As String) As IEnumerable(Of IInfoElement)
        Dim prefix = "|||"
        If line.IsNullOrEmpty() Then Return Nothing
        If Not line.StartsWith(prefix) Then Return Nothing
        ' A bare "|||", optionally followed by "\" or "/" (e.g. "||| /"), is a valid header with
        ' no elements; an empty array means a header, and Nothing means not a header.
        If line.TrimAllWhitespace().IsIn({prefix, prefix & "\", prefix & "/"}) Then Return New IInfoElement() {}
        ' Every "|||" in the line is replaced, so "||| ITEM ..." is read as "COLLECTION ITEM ...".
        Dim sql = line?.Replace("|||", NoTranslate("COLLECTION "))
        Dim cs = sql.TryCronoDeserialize(Of CollectionStatement)
        ' A line that fails to deserialize is not a header, so IsValidMarkdownPartHeader returns
        ' False for it.
        If cs Is Nothing Then Return Nothing
        Return cs.Elements.EmptyIfNull().ToList()
    End Function

    Private Function GetContentAfterInterpolation(engine As EngineContext) As String
        ' The lazy quantifier matches each pair separately, so "{{a}} and {{b}}" gives two matches
        ' rather than one.
        Dim pattern = "{{(.*?)}}"
        Return Content.RegExReplace(pattern, Function(m) ApplyInterpolation(m, engine))
    End Function

    Public Function ApplyInterpolation(match As Match, engine As EngineContext) As String
        Try
            Dim expr = match.Groups(1).Value.ToExpression(Nothing)
            Return expr.Evaluate(engine).ToString()
        Catch ex As Exception
            ' A failed expression is replaced inline by a span with class error-message holding
            ' the message, passed through EnUnaLinea before it goes into the markdown text.
            Dim span = New XElement("span")
            span.AddText(ex.Message)
            span.AddClass("error-message")
            Return span.ToString().EnUnaLinea()
        End Try
    End Function

End Class

<SDL("CONTAINER")>
Public Class ContainerElement
    Implements IInfoElement

    Public Property Id As String
    Public Property [Class] As String
    Public Property Style As String
    Public Property Columns As String
    Public Property Rows As Integer
    Public Property GridTemplateColumns As String
    Public Property GridTemplateRows As String
    Public Property ColumnGap As String
    Public Property RowGap As String
    Public Property Gap As String
    Public Property BackgroundColor As String

    ''' <summary>
    ''' GridTemplateColumns comes first; otherwise an integer Columns becomes that many auto tracks
    ''' ("3" gives "auto auto auto"); any other non-empty Columns is used as the template itself.
    ''' </summary>
    Private ReadOnly Property ActualGridTemplateColumns As String
        Get
            If GridTemplateColumns IsNot Nothing Then
                Return GridTemplateColumns
            ElseIf IsIntegerString(Columns) Then
                Return Enumerable.Repeat("auto", CInt(Columns)).JoinSpace()
            ElseIf Not Columns.IsNullOrEmpty() Then
                Return Columns
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private ReadOnly Property ActualGridTemplateRows As String
        Get
            If GridTemplateRows IsNot Nothing Then
                Return GridTemplateRows
            ElseIf Rows > 0 Then
                Return Enumerable.Repeat("auto", Rows).JoinSpace()
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend ReadOnly Property DivItem As XElement
        Get
            Dim item = New XElement("div", "")
            item.AddClass("layout-container")
            item.AddClass([Class])
            item.AddAttributeIfNotNull("id", Id)
            Dim css = Me.Style
            ' Declarations are appended to the Style text in this order, and display:grid is added
            ' every time.
            css = css.AddCssStyle("display", "grid")
            css = css.AddCssStyle("grid-template-columns", ActualGridTemplateColumns)
            css = css.AddCssStyle("grid-template-rows", ActualGridTemplateRows)
            css = css.AddCssStyle("column-gap", ColumnGap)
            css = css.AddCssStyle("row-gap", RowGap)
            css = css.AddCssStyle("gap", Gap)
            css = css.AddCssStyle("background-color", BackgroundColor)
            ' The container always gets a style attribute, since display:grid is always present.
            item.AddAttribute("style", css)
            Return item
        End Get
    End Property

End Class

<SDL("ITEM")>
Public Class ItemElement
    Implements IInfoElement

    Public Property Id As String
    Public Property [Class] As String

    Public Property Style As String

    Public Property GridColumn As String
    Public Property GridRow As String

    Public Property BackgroundColor As String
    Public Property MinHeight As String
    Public Property MaxHeight As String
    Public Property MinWidth As String
    Public Property MaxWidth As String

    Public Property Border As String
    Public Property Padding As String

    Friend ReadOnly Property DivItem As XElement
        Get
            Dim item = New XElement("div", "")
            item.AddAttributeIfNotNull("id", Id)
            ' The class replaces nothing here, whereas the container adds its class beside
            ' layout-container.
            item.AddAttributeIfNotNull("class", [Class])
            Dim css = Me.Style
            css = css.AddCssStyle("grid-column", GridColumn)
            css = css.AddCssStyle("grid-row", GridRow)
            css = css.AddCssStyle("background-color", BackgroundColor)
            css = css.AddCssStyle("min-height", MinHeight)
            css = css.AddCssStyle("max-height", MaxHeight)
            css = css.AddCssStyle("min-width", MinWidth)
            css = css.AddCssStyle("max-width", MaxWidth)
            css = css.AddCssStyle("border", Border)
            css = css.AddCssStyle("padding", Padding)
            ' NullIfEmpty lets the style attribute be left out when Style and every property add
            ' nothing.
            item.AddAttributeIfNotNull("style", css.NullIfEmpty())
            Return item
        End Get
    End Property

End Class
