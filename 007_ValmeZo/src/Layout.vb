' Describes a layout node that can hold nested child layouts, with width and height strings for
' its items, a visibility flag, an orientation and an optional data panel, and is tagged with the
' SDL attribute under the LAYOUT key.
Imports ValmeZo.Language
Imports Sydadex.Sql

<SDL("LAYOUT")>
Public Class Layout
    Implements ILayout

    Private _Items As IEnumerable(Of ILayout)

    Public Property Name As String Implements ILayout.Name
    Public Property ItemHeight As String Implements ILayout.ItemHeight

    Public Property Items As IEnumerable(Of ILayout) Implements ILayout.Items
        Get
            ' Reading Items after it was set to Nothing gives an empty array, so callers can
            ' enumerate without a null check.
            If _Items Is Nothing Then
                Return New ILayout() {}
            Else
                Return _Items
            End If
        End Get
        Set(value As IEnumerable(Of ILayout))
            _Items = value
        End Set
    End Property

    Public Property ItemWidth As String Implements ILayout.ItemWidth
    Public Property IsVisible As Boolean = True Implements ILayout.IsVisible
    Public Property Orientation As LayoutOrientation Implements ILayout.Orientation
    Public Property DataPanel As IPanel Implements ILayout.DataPanel

    Public Sub New()
        Items = New List(Of ILayout)
        ' Both sizes default to "*", and new nodes are visible by default.
        ItemHeight = "*"
        ItemWidth = "*"
    End Sub

End Class
