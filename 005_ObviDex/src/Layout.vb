Imports Sydadex.Sql
Imports System.Xml.Serialization
Imports ValmeZo

''' <summary>
''' A layout nests other layouts or panels in Items, arranged by Orientation. Item sizes default to
''' "*".
''' </summary>
<SDL("LAYOUT")>
Public Class Layout
    Implements ILayout

    ''' <summary>
    ''' Altura de items (rows, *, auto)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ItemHeight As String = "*" Implements ILayout.ItemHeight

    Private _Items As IEnumerable(Of ILayout) = New List(Of ILayout)

    ''' <summary>
    ''' Layouts o paneles contenidos
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Items As IEnumerable(Of ILayout) Implements ILayout.Items
        Get
            ' Items never returns Nothing. Setting it to Nothing makes it read back as an empty
            ' array.
            Return If(_Items, New ILayout() {})
        End Get
        Set(value As IEnumerable(Of ILayout))
            _Items = value
        End Set
    End Property

    ''' <summary>
    ''' Ancho de item
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ItemWidth As String = "*" Implements ILayout.ItemWidth

    Public Property Orientation As LayoutOrientation Implements ILayout.Orientation

    Public Property DataPanel As ICommonPanel Implements ILayout.DataPanel
End Class
