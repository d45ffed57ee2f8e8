' Extension methods over LINQ to XML that find a descendant element by local name, read an
' attribute value, and convert an XML tree into CmlElement nodes. The conversion recurses through
' child nodes, storing attribute values and leading text as serialized expressions, and the
' XDocument overload starts it at the root.
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

Public Module ExtensionesDeXElement


    ''' <summary>
    ''' Obtiene el descendiente de un elemento XML a partir del name
    ''' </summary>
    ''' <param name="xdoc"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetDescendant(xdoc As Xml.Linq.XContainer, name As String) As XElement
        ' SingleOrDefault returns Nothing when no descendant matches and throws when two or more
        ' share the local name.
        Return xdoc.Descendants.Where(Function(n) n.Name.LocalName.EsIgualA(name)).SingleOrDefault
    End Function


    ''' <summary>
    ''' Obtiene el valor para un determinado atributo (name) de un elemento XML. Si no existe, se obtiene Nothing
    ''' </summary>
    ''' <param name="xelement"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetAttribute(xelement As XElement, name As String) As String
        ' The exact XName lookup runs first; only if it finds nothing does the looser
        ' EsEquivalente comparison on local names apply, taking the first match.
        Dim attr = xelement.Attributes(XName.Get(name)).SingleOrDefault
        If attr Is Nothing Then
            attr = xelement.Attributes.Where(Function(a) a.LocalName.EsEquivalente(name)).FirstOrDefault
        End If
        Return attr?.Value

    End Function
    <Extension>
    Public Function LocalName(att As XAttribute) As String
        Return att.Name.LocalName
    End Function
    <Extension>
    Public Function ToSydadexXml(node As XNode) As ICmlElement
        Dim result As New CmlElement
        If TypeOf node Is XElement Then
            Dim xe = DirectCast(node, XElement)
            result.Name = xe.Name.LocalName
            For Each a In xe.Attributes
                result.Attributes.Add(a.Name.LocalName, SydadexSerialize(a.Value).ToExpression)
            Next
            Dim descendants = xe.Nodes
            ' Only a leading text node becomes the "Text" attribute; later text nodes become "text
            ' node" children.
            If TypeOf descendants.FirstOrDefault Is XText Then
                Dim text = Cast(Of XText)(descendants.First).Value
                If Not text.IsEmpty Then
                    result.Attributes.Add("Text", SydadexSerialize(text).ToExpression)
                End If
                descendants = descendants.Skip(1)
            End If
            ' Comments and other non-element, non-text nodes yield Nothing and are dropped by
            ' SkipNulls.
            result.Items = descendants.Select(Function(e) e.ToSydadexXml).SkipNulls.ToList
            Return result
        ElseIf TypeOf node Is XText Then
            result.Name = "text node"
            result.Attributes.Add("Text", SydadexSerialize(Cast(Of XText)(node).Value).ToExpression)
            Return result
        End If
        Return Nothing
    End Function
    <Extension>
    Public Function ToSydadexXml(doc As XDocument) As ICmlElement
        Return doc.Root.ToSydadexXml
    End Function
End Module
