' Converts a Json.NET token tree into an XDocument with a single "root" element, and from there
' into a DataSet. ToXML chooses how to start, AddChildren walks the tokens recursively, and
' AddTable turns each array item into a sibling element named after the array. For example,
' {"a":"x","b":[{"c":"y"},{"c":"z"}]} gives root/a plus two root/b elements, each holding one c.
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports Sydadex.Sql
Imports Newtonsoft.Json.Linq

Public Module ExtensionesDeJson

    <Extension>
    Public Function InferDataset(json As JToken) As DataSet
        Return json.ToXML.InferDataset
    End Function

    <Extension>
    Public Function ToXML(json As JToken) As XDocument
        Dim x As New XDocument
        Dim xnode As XElement = x.AddElement("root")
        ' A top-level array has no property name, so its items are named MyTable.
        If TypeOf json Is JArray Then
            AddTable(xnode, "MyTable", CType(json, JArray))
            Return x
        End If

        AddChildren(xnode, json)

        Return x
    End Function

    Private Sub AddChildren(xnode As XContainer, token As JToken)
        If TypeOf token Is JProperty Then
            Dim prop = CType(token, JProperty)
            ' Arrays add no wrapper element: each item becomes an element named after the property
            ' and is appended directly to the current node.
            If TypeOf prop.Value Is JArray Then
                AddTable(xnode, prop.Name, CType(prop.Value, JArray))
            Else
                AddChildren(xnode.AddElement(prop.Name), prop.Value)
            End If
        ElseIf token.HasValues Then
            For Each jt In token.Children
                AddChildren(xnode, jt)
            Next
        ElseIf TypeOf token Is JValue Then
            Dim obj = CType(token, JValue).Value
            Dim str As String
            ' Numbers pass through Double before ToNeutralFormat. A null value gives Nothing,
            ' which XContainer.Add ignores, so the element stays empty.
            If obj IsNot Nothing AndAlso obj.GetType.IsNumericType Then
                str = CDbl(obj).ToNeutralFormat
            Else
                str = obj?.ToString.CleanInvalidXmlChars
            End If
            xnode.Add(str)

        ElseIf TypeOf token Is JObject Then
            Dim obj = CType(token, JObject)
            ' An empty object adds no content, so its property element stays empty.
            If obj.Count <> 0 Then
                Throw New NotImplementedException
            End If
        Else
            ' Other tokens with no values end up here and throw, for example an empty array placed
            ' directly inside another array.
            Throw New NotImplementedException
        End If
    End Sub

    Private Sub AddTable(xnode As XContainer, tableName As String, token As JArray)
        For Each child In token.Children
            AddChildren(xnode.AddElement(tableName), child)
        Next
    End Sub

End Module
