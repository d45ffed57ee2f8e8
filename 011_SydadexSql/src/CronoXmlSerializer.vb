''' <summary>
''' Renders an ICmlElement as its name, bracketed when needed, then a parenthesized, comma-separated
''' list of key=value attributes with each value kept on one line. Child items are serialized,
''' indented and appended as a last Items=(...) entry. An element with neither gets only its name
''' and a line break.
''' </summary>
Public Class CronoXmlSerializer : Inherits CustomSerializer(Of ICmlElement)
    Sub New(cml As ICmlElement)
        MyBase.New(cml)
    End Sub
    Public Overrides Function Serialize() As String
        Dim node = Item
        Dim sb As New Text.StringBuilder
        sb.Append(node.Name.EncorchetaSiToca)
        Dim methods = node.Attributes.EmptyIfNull.Select(Function(a) $"{a.Key.EncorchetaSiToca}={  a.Value.CronoSerialize.EnUnaLinea }").ToList
        Dim selector = node.Items.EmptyIfNull.Select(Function(i) i.CronoSerialize.Tabulado()).ToList
        If selector.Count <> 0 Then
            methods.Add($"{NameOf(node.Items)}=({vbCrLf}{String.Join("," & vbCrLf, selector)})")
        End If
        If methods.IsEmpty = False Then sb.Append($"({String.Join(", ", methods)})")
        sb.AppendLine()

        Return sb.ToString
    End Function
End Class
