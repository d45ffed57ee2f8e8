' Extension methods for LINQ to XML trees holding HTML-like markup. They test elements by local
' name, class and id, and collect the attributes that carry link targets. They also run a small
' CSS-like selector engine and flatten selected elements into a DataTable. The public
' SelectWithCss splits a selector on commas and spaces and hands each space-separated chain to the
' private recursive overload. That overload filters descendants through IsClass and IsId.
' ToDataTable and FindCssElementMovingUp are both built on SelectWithCss, while the URI helpers
' share the UriAttributeNames list as their only filter on attribute names.
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports Sydadex.Sql

Public Module ExtensionesDeXElement

    ''' <summary>
    ''' Shared by IsUriAttribute and IsInternalUriAttribute: an attribute whose name is not in this
    ''' list is never reported by either.
    ''' </summary>
    Private UriAttributeNames As New StringList({"href", "src", "action", "data-href"})

    <Extension()>
    Public Function IsClass(element As XElement, className As String) As Boolean
        ' The class attribute is split on single spaces, so class "btn primary" matches "primary";
        ' doubled spaces produce empty tokens that are compared as well.
        Return (element.HasAttribute("class") AndAlso element.AttributeInsenstive("class").Value.Split(" ").Where(Function(s) s.EsEquivalente(className)).Count <> 0)
    End Function

    <Extension()>
    Public Function [Is](element As XElement, name As String)
        ' A Nothing element gives False instead of throwing, and only the local name is compared,
        ' so any namespace is ignored.
        Return element IsNot Nothing AndAlso LocalName(element).EsEquivalente(name)
    End Function

    <Extension()>
    Public Function IsForm(element As XElement) As Boolean
        Return element.[Is]("form")
    End Function

    <Extension()>
    Public Function IsDiv(element As XElement) As Boolean
        Return element.[Is]("div")
    End Function

    <Extension()>
    Public Function IsParagraph(element As XElement) As Boolean
        Return element.[Is]("p")
    End Function

    <Extension()>
    Public Function IsParagraphWithDisplay(element As XElement) As Boolean
        ' Value is the text of all descendants, so the paragraph qualifies only if it has no text
        ' at any depth and exactly one child element, which is a Display.
        Return IsParagraph(element) AndAlso element.Value.IsNullOrEmpty AndAlso
            element.Elements.Count = 1 AndAlso element.Elements.Single.IsDisplay
    End Function

    <Extension()>
    Public Function IsDisplay(element As XElement) As Boolean
        Return element.[Is]("Display")
    End Function

    <Extension()>
    Public Function IsAnchor(element As XElement) As Boolean
        Return element.[Is]("a")
    End Function

    <Extension()>
    Public Function IsImg(element As XElement) As Boolean
        Return element.[Is]("img")
    End Function


    <Extension()>
    Public Function IsScript(element As XElement) As Boolean
        Return element.[Is]("script")
    End Function


    <Extension()>
    Public Function IsHtml(element As XElement) As Boolean
        Return LocalName(element).EsEquivalente("html")
    End Function

    <Extension()>
    Public Function IsId(element As XElement, id As String) As Boolean
        ' The id attribute name comes from the enum through AttributeName; the presence check uses
        ' the enum overload, while the read uses this string.
        Dim idName As String = AttributeName(CommonAttributeNames.Id)
        Return element.HasAttribute(CommonAttributeNames.Id) AndAlso element.GetAttribute(idName).EsEquivalente(id)
    End Function

    <Extension()>
    Public Function LocalName(element As XElement) As String
        ' Null-conditional access returns Nothing for a Nothing element or name rather than
        ' throwing.
        Return element?.Name?.LocalName
    End Function

    <Extension()>
    Public Function IsNamed(element As XElement, names As IEnumerable(Of String)) As Boolean
        Return element.Name.[Is](names)
    End Function

    <Extension()>
    Public Function ReadInnerXml(element As XElement) As String
        Dim reader As XmlReader = element.CreateReader
        ' The reader starts before the element; MoveToContent places it on the element, so
        ' ReadInnerXml returns the children's markup without the element's own tags.
        reader.MoveToContent()
        Return reader.ReadInnerXml
    End Function

    <Extension()>
    Public Function DescendantsNamed(element As XContainer, named As XElement) As IEnumerable(Of XElement)
        ' Only the local name of the given element is used; its namespace and attributes play no
        ' part.
        Return DescendantsNamed(element, named.LocalName)
    End Function

    <Extension()>
    Public Function DescendantsNamed(element As XContainer, names As IEnumerable(Of String)) As IEnumerable(Of XElement)
        ' Matches elements at any depth below the container, in document order, whose local name
        ' equals any of the names.
        Return element.DescendantNodes.
                    OfType(Of XElement).
                    Where(Function(i) IsNamed(i, names))
    End Function


    <Extension()>
    Public Function DescendantsNamed(element As XContainer, name As String) As IEnumerable(Of XElement)
        Return element.DescendantsNamed({name})
    End Function

    <Extension()>
    Public Function SlotArticle(element As XContainer) As XElement
        Return element.GetDescendant("slot-article")
    End Function

    <Extension>
    Public Function GetChild(element As XContainer, name As String) As XElement
        ' Looks at direct children only and returns the first match, or Nothing when no child has
        ' that name.
        Return element.Nodes.
            OfType(Of XElement)().
            FirstOrDefault(Function(node) node.Name.[Is](name))
    End Function

    <Extension()>
    Public Function [Is](xname As XName, names As IEnumerable(Of String)) As Boolean
        Dim localName As String = xname.LocalName
        Return names.Any(Function(name) name.EsEquivalente(localName))
    End Function

    <Extension()>
    Public Function [Is](xname As XName, name As String) As Boolean
        Return xname.LocalName.EsEquivalente(name)
    End Function

    <Extension()>
    Public Function IsUriAttribute(e As XElement, attributeName As String, value As String) As Boolean
        ' Normalising a missing value to empty keeps the StartsWith checks below from failing on
        ' Nothing.
        value = value.EmptyIfNull
        If UriAttributeNames.Contains(attributeName) Then
            ' Inline data, mail links and fragment references are rejected for every element;
            ' these prefix checks are case-sensitive.
            If value.StartsWith("data:") Then
                Return False
            End If
            If value.StartsWith("mailto:") Then
                Return False
            End If
            If value.StartsWith("#") Then
                Return False
            End If
            ' Only specific element and attribute pairs count. For example, link href and img src
            ' return True, while img href and div src fall through to False. data-href counts on
            ' any element.
            If LocalName(e).EsEquivalente("link") And attributeName.EsEquivalente("href") Then
                Return True
            End If
            If LocalName(e).EsEquivalente("img") And attributeName.EsEquivalente("src") Then
                Return True
            End If
            If LocalName(e).EsEquivalente("a") And attributeName.EsEquivalente("href") Then
                Return True
            End If
            If LocalName(e).EsEquivalente("form") And attributeName.EsEquivalente("action") Then
                Return True
            End If
            If LocalName(e).EsEquivalente("script") And attributeName.EsEquivalente("src") Then
                Return True
            End If
            If attributeName.EsEquivalente("data-href") Then
                Return True
            End If
        End If
        Return False
    End Function

    <Extension()>
    Public Function IsUriAttribute(e As XAttribute) As Boolean
        ' The attribute's parent element supplies the element name; LocalName tolerates a detached
        ' attribute whose Parent is Nothing.
        Return IsUriAttribute(e.Parent, e.Name.LocalName, e.Value)
    End Function

    <Extension()>
    Public Function IsInternalUriAttribute(e As XAttribute) As Boolean
        ' Unlike IsUriAttribute, no element pairing is checked, so a div with href "#top" counts
        ' as internal.
        Return UriAttributeNames.Contains(e.Name.LocalName) AndAlso e.Value.StartsWith("#")
    End Function

    <Extension()>
    Public Iterator Function UriAttributes(e As XElement) As IEnumerable(Of XAttribute)
        Dim a As XAttribute
        For Each a In e.Attributes
            If a.IsUriAttribute Then
                Yield a
            End If
        Next
        For Each i As XElement In e.Elements
            For Each a In i.UriAttributes
                Yield a
            Next
        Next
    End Function

    <Extension()>
    Public Iterator Function InternalUriAttributes(e As XElement) As IEnumerable(Of XAttribute)
        Dim a As XAttribute
        For Each a In e.Attributes
            If a.IsInternalUriAttribute Then
                Yield a
            End If
        Next
        For Each i As XElement In e.Elements
            For Each a In i.InternalUriAttributes
                Yield a
            Next
        Next
    End Function

    <Extension()>
    Public Function UriAttributes(xdoc As XDocument) As IEnumerable(Of XAttribute)
        Return xdoc.Root.UriAttributes
    End Function

    <Extension()>
    Public Function Uris(xdoc As XDocument) As IEnumerable(Of Uri)
        ' Every URI attribute in the document is converted through ToUri, with duplicates kept.
        Return UriAttributes(xdoc).Select(Function(u) u.Value.ToUri())
    End Function

    <Extension()>
    Public Function RelativeUris(xdoc As XDocument) As IEnumerable(Of Uri)
        ' Keeps only the converted URIs that are not absolute.
        Return Uris(xdoc).Where(Function(u) u.IsAbsoluteUri = False)
    End Function

    <Extension()>
    Public Function InternalAnchors(xdoc As XDocument) As IEnumerable(Of String)
        Dim attName As String = "id"
        ' Gathers every id value in the document once each, materialised as a list at call time.
        Return xdoc.Descendants.Where(Function(d) d.HasAttribute(attName)).
            Select(Function(d) d.GetAttribute(attName)).Distinct.ToList
    End Function

    <Extension>
    Public Function FindCssElementMovingUp(node As XElement, selector As String) As XElement
        ' The selector is tried from the node upward. Zero matches moves to the parent, and
        ' exactly one match returns it. Two or more matches stop the search and return Nothing.
        ' Because selection looks only at descendants, the starting node itself can never be the
        ' result.
        While node IsNot Nothing
            Dim el As List(Of XElement) = SelectWithCss(node, selector).ToList
            If el.Count = 0 Then
                node = node.Parent
            ElseIf el.Count = 1 Then
                Return el.Single
            Else
                Exit While
            End If
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Segments act as descendant combinators. For "ul li", the code first finds every ul below the
    ''' node, then every li below each of those ul elements. With no segments, the node itself is
    ''' returned.
    ''' </summary>
    Private Function SelectWithCss(node As XElement, segments As IEnumerable(Of String)) As IEnumerable(Of XElement)
        If segments.Count = 0 Then
            Return {node}
        ElseIf segments.Count > 1 Then
            Return SelectWithCss(node, {segments.First}).
                SelectMany(Function(n) SelectWithCss(n, segments.Skip(1)))
        Else
            ' Each segment is lowercased and trimmed; an empty segment, for example from two
            ' spaces in a row, throws.
            Dim part As String = segments.Single.ToLower.Trim
            If part = String.Empty Then
                Throw New NotImplementedException(Language.Literals.CssSelectorAbsentOrBadlyDefined)
            End If
            Dim tag As String = Nothing
            Dim className As String = Nothing
            Dim id As String = Nothing
            ' A segment holding both "." and "#" is rejected. "div.item" gives tag "div" and class
            ' "item". ".item" leaves the tag empty, so any element matches. For "a.b.c", only the
            ' first and last pieces are used.
            If part.Contains(".") AndAlso part.Contains("#") Then
                Throw New NotImplementedException
            ElseIf part.Contains(".") Then
                tag = part.Split(".").First
                className = part.Split(".").Last
            ElseIf part.Contains("#") Then
                tag = part.Split("#").First
                id = part.Split("#").Last
            Else
                tag = part
            End If
            ' The tag is compared with the lowercased local name, so "DIV" in markup matches
            ' "div".
            Dim i As IEnumerable(Of XElement) = node.Descendants.Where(Function(n) tag = "" OrElse n.Name.LocalName.ToLower = tag)
            If className IsNot Nothing Then
                Return i.Where(Function(n) n.IsClass(className))
            ElseIf id IsNot Nothing Then
                Return i.Where(Function(n) n.IsId(id))
            Else
                Return i
            End If
        End If
    End Function

    <Extension()>
    Public Function SelectWithCss(node As XElement, path As String) As IEnumerable(Of XElement)
        ' Comma-separated alternatives are unioned. Distinct drops elements matched by more than
        ' one alternative, for example "h1, .title" hitting the same heading once. The result is
        ' built eagerly.
        Return path.Split(",").Select(Function(part) part.Trim).
            SelectMany(Function(s) SelectWithCss(node, s.Split(" ").AsEnumerable)).Distinct.ToList()
    End Function

    <Extension>
    Public Sub RemoveAttributeIfExists(element As XElement, name As [Enum])
        element.RemoveAttributeIfExists(AttributeName(name))
    End Sub

    <Extension>
    Public Sub RemoveFromParent(element As IEnumerable(Of XElement))
        For Each e As XElement In element
            e.RemoveFromParent()
        Next
    End Sub

    <Extension>
    Public Function IsTemplateMark(node As XElement) As Boolean
        ' A template mark is a script element that carries the internal component-name attribute.
        Return node.IsScript AndAlso node.HasAttribute(InternalAttributeNames.ComponentName)
    End Function

    <Extension>
    Public Sub RemoveFromParent(element As XElement)
        ' XNode.Remove throws on a node without a parent, so detached elements are left untouched.
        If element.Parent IsNot Nothing Then
            element.Remove()
        End If
    End Sub
    <Extension>
    Public Sub RemoveAttributeIfExists(element As XElement, name As String)
        ' Does nothing when the attribute is absent.
        Dim att As XAttribute = element.GetAttributeByName(name)
        If att IsNot Nothing Then
            att.Remove()
        End If
    End Sub

    <Extension>
    Public Function ToDataTable(doc As XDocument, cssPath As String, columns As IEnumerable(Of String)) As DataTable
        Return doc.Root.ToDataTable(cssPath, columns)
    End Function

    <Extension>
    Public Function ToDataTable(element As XElement, cssPath As String, columns As IEnumerable(Of String)) As DataTable
        ' Wraps the single element so that the enumerable overload does all the work.
        Return ToDataTable(New XElement() {element}, cssPath, columns)
    End Function

    <Extension>
    Public Function ToDataTable(elements As IEnumerable(Of XElement), cssPath As String, columns As IEnumerable(Of String)) As DataTable

        ' When JsonPath reports a custom column name, the selector is taken as SecondPartSplit of
        ' the path on a space.
        cssPath = GetColumnPath(cssPath)

        ' Rows are collected from every input element in order; overlapping inputs can yield the
        ' same element twice.
        Dim nodes As List(Of XElement) = elements.SelectMany(Function(i) SelectWithCss(i, cssPath)).ToList

        Dim result As New DataTable
        Dim columnName As Object

        ' Without columns, the table has one column whose name is derived from the selector, and
        ' each row holds the whole element's markup from ToXml.
        If columns Is Nothing Then
            'SI SE BUSCA SÓLO POR UN ELEMENTO
            columnName = GetColumnName(cssPath)
            result.AddColumn(Of String)(columnName)
            For Each e As XElement In nodes
                result.Rows.Add(e.ToXml)
            Next
        Else
            ' Columns are created in the same order as the row values are added below, so
            ' positions line up.
            For Each c As String In columns
                columnName = GetColumnName(c)
                result.AddColumn(Of String)(columnName)
            Next
            For Each e As XElement In nodes
                Dim row As New List(Of Object)
                For Each columnPath As String In columns
                    cssPath = GetColumnPath(columnPath)
                    ' Each column selector runs inside the row element; SingleOrDefault throws if
                    ' it matches more than one element there.
                    Dim node As XElement = e.SelectWithCss(cssPath).SingleOrDefault
                    ' XElement.Value is never Nothing, so this branch is taken only when the
                    ' column selector found no element, which stores DBNull.
                    If node?.Value Is Nothing Then
                        row.Add(DBNull.Value)
                    Else
                        ' Text is whitespace-trimmed and HTML-decoded before it is stored.
                        row.Add(node.Value.TrimAllWhitespace.HtmlDecode())
                    End If
                Next
                result.Rows.Add(row.ToArray)
            Next
        End If
        Return result
    End Function

    Private Function GetColumnPath(cssPath As String) As String
        If JsonPath.HasCustomColumnName(cssPath) Then
            Return cssPath.SecondPartSplit(" ")
        Else
            Return cssPath
        End If
    End Function

    Private Function GetColumnName(cssPath As String) As Object
        ' A custom name from JsonPath takes priority; otherwise the first word of the path is
        ' used, with characters removed by RemoveNotNormalChars and any "#" or "." stripped.
        If JsonPath.HasCustomColumnName(cssPath) Then
            Return JsonPath.CustomColumnName(cssPath)
        Else
            Return cssPath.Words.First.RemoveNotNormalChars().RemoveChars("#.")
        End If
    End Function

End Module
