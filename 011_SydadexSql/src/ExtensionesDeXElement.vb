' Reads XML through LINQ to XML and converts it into the program's CmlElement tree. Lookups match
' on local names, ignoring namespaces, and the conversion recurses through child nodes, keeping
' only elements and text.
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

Public Module ExtensionesDeXElement

    <Extension>
    Public Function GetDescendant(xdoc As XContainer, name As String) As XElement
        ' SingleOrDefault returns Nothing when no descendant at any depth matches, and throws
        ' InvalidOperationException when more than one does.
        Return xdoc.Descendants.Where(Function(n) n.Name.LocalName.EsIgualA(name)).SingleOrDefault
    End Function

    <Extension>
    Public Function GetAttribute(xelement As XElement, name As String) As String
        ' The exact namespace-free name is tried first. The fallback takes the first attribute
        ' whose local name passes EsEquivalente, so a namespaced attribute can still be found;
        ' Nothing comes back when neither matches.
        Dim att = xelement.Attributes(XName.Get(name)).SingleOrDefault
        If att Is Nothing Then
            att = xelement.Attributes.Where(Function(a) a.LocalName().EsEquivalente(name)).FirstOrDefault
        End If
        Return att?.Value()
    End Function

    <Extension>
    Public Function LocalName(att As XAttribute) As String
        Return att.Name.LocalName()
    End Function

    <Extension>
    Public Function ToSydadexXml(node As XNode) As ICmlElement

        Dim result As New CmlElement

        If TypeOf node Is XElement Then

            Dim element = DirectCast(node, XElement)

            ' Only the local name is kept, so namespaces are dropped.
            result.Name = element.Name.LocalName

            For Each attribute In element.Attributes()
                result.Attributes().Add(attribute.Name.LocalName, attribute.Value.SydadexSerialize().ToExpression)
            Next

            Dim nodes = element.Nodes()

            ' Only a leading non-empty text node becomes the Text attribute. For example, an
            ' element a with attribute x, then text hi, then child b, gives attributes x and Text
            ' plus one item b; any later text nodes become "text node" items.
            If TryCast(nodes.FirstOrDefault, XText) IsNot Nothing Then
                Dim txt = CType(nodes.First, XText).Value
                If Not txt.IsEmpty Then
                    result.Attributes().Add("Text", txt.SydadexSerialize().ToExpression)
                End If
                nodes = nodes.Skip(1)
            End If

            ' Comments, processing instructions and other node kinds convert to Nothing and are
            ' dropped here.
            result.Items = nodes.Select(Function(e) e.ToSydadexXml()).SkipNulls.ToList

            Return result

        ElseIf TypeOf node Is XText Then

            result.Name = "text node"
            result.Attributes().Add("Text", CType(node, XText).Value().SydadexSerialize().ToExpression)
            Return result

        Else
            Return Nothing
        End If

    End Function

    <Extension>
    Public Function ToSydadexXml(doc As XDocument) As ICmlElement

        ' A document without a root passes Nothing, which fails both type tests, so Nothing is
        ' returned.
        Return CType(doc.Root, XNode).ToSydadexXml

    End Function

End Module
