' A layout node with orientation and item size that nests child layouts and holds a data panel; it
' is declared visible by default.
Imports Sydadex.Sql

Public Interface ILayout

    Property Name As String
    Property Orientation As LayoutOrientation
    Property ItemWidth As String
    Property ItemHeight As String
    <DontSerializeDefaultValue, DefaultValue(True)>
    Property IsVisible As Boolean
    Property Items As IEnumerable(Of ILayout)
    Property DataPanel As IPanel

End Interface
