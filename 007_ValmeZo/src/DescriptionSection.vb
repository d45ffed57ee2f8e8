''' <summary>
''' Holds one parsed Markdown section: its key, its description text, and its "- key: value" items,
''' with ItemKeys keeping them in the order they were written. Item returns Nothing for a missing
''' key. Position searches ItemKeys ignoring case and counts from 1, so the first listed item gives
''' 1.
''' </summary>
Public Class DescriptionSection
    Public ReadOnly Property Key As String
    Public ReadOnly Property Description As String
    Public ReadOnly Property Items As IReadOnlyDictionary(Of String, String)
    Public ReadOnly Property ItemKeys As IReadOnlyList(Of String)

    Public Sub New(key As String, description As String, items As IReadOnlyDictionary(Of String, String), itemKeys As IReadOnlyList(Of String))
        Me._Key = key
        Me._Description = description
        Me._Items = items
        Me._ItemKeys = itemKeys
    End Sub

    Public Function Item(itemKey As String) As String
        Dim value As String = Nothing
        If Not Items.TryGetValue(itemKey, value) Then Return Nothing
        Return value
    End Function

    ' Posición 1-based del ítem dentro de la sección, o Nothing si no existe.
    Public Function Position(itemKey As String) As Integer?
        Dim index = ItemKeys.ToList.FindIndex(Function(k) k.Equals(itemKey, StringComparison.OrdinalIgnoreCase))
        Return If(index >= 0, index + 1, CType(Nothing, Integer?))
    End Function
End Class
