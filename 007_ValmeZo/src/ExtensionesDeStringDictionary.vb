' Extension methods for a string-keyed dictionary of objects: add a key only when it is absent,
' and render every entry as one comma-separated text.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeStringDictionary

    <Extension()>
    Public Sub AddIfNotExists(dic As StringDictionary(Of Object), key As String, obj As Object)
        ' An existing key keeps its value, and the new object is dropped without an error.
        If Not dic.ContainsKey(key) Then
            dic.Add(key, obj)
        End If
    End Sub

    <Extension()>
    Function Serialize(dic As StringDictionary(Of Object)) As String
        Dim list As New List(Of String)
        For Each key In dic.Keys
            ' Each value is turned to text by SydadexSerialize, one key=value pair per key.
            list.Add(String.Format("{0}={1}", key, SydadexConvert.SydadexSerialize(dic(key))))
        Next
        Return String.Join(", ", list)
    End Function

End Module
