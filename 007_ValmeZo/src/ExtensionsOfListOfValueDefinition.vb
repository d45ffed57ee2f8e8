''' <summary>
''' Picks the DevExtreme widget for a list of values, whether a definition or a built instance:
''' dxTagBox when multiple selection is allowed, otherwise dxSelectBox.
''' </summary>
Public Module ExtensionsOfListOfValueDefinition

    <Runtime.CompilerServices.Extension()>
    Public Function DevExtremeControl(lov As ListOfValueDefinition) As String
        Return AppropiateDevExtremeSelector(lov.AllowMultiselect)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function DevExtremeControl(lov As ListOfValue) As String
        Return AppropiateDevExtremeSelector(lov.AllowMultiselect)
    End Function
    Private Function AppropiateDevExtremeSelector(allowMultiSelect As Boolean) As String
        Return If(allowMultiSelect, "dxTagBox", "dxSelectBox")
    End Function
End Module
