' Holds a table's display and search options, each class mapped to an SDL name for serialization.
' TableOptions creates its two option objects on first read, so callers can use them without null
' checks. TableAppearanceElement also turns its settings into a dictionary for the client-side
' grid, nesting the sorting mode under its own key.
Imports ValmeZo.Language

<Sql.SDL("TABLE OPTIONS")>
Public Class TableOptions

    Private _Appearance As TableAppearanceElement

    Public Property Appearance As TableAppearanceElement
        Get
            ' The getter never returns Nothing: assigning Nothing only means a new default object
            ' is created on the next read.
            If _Appearance Is Nothing Then
                _Appearance = New TableAppearanceElement()
            End If
            Return _Appearance
        End Get
        Set(value As TableAppearanceElement)
            _Appearance = value
        End Set
    End Property


    Private _SearchOptions As TableSearchOptions
    Public Property SearchOptions As TableSearchOptions
        Get
            If _SearchOptions Is Nothing Then
                _SearchOptions = New TableSearchOptions()
            End If
            Return _SearchOptions
        End Get
        Set(value As TableSearchOptions)
            _SearchOptions = value
        End Set
    End Property

End Class

<Sql.SDL("SEARCH PANEL")>
Public Class TableSearchOptions

    ''' <summary>
    ''' The search panel is hidden by default, with a width of 240 and both column filtering and
    ''' column searching allowed.
    ''' </summary>
    Public Property SearchPanelVisible As Boolean = False

    Public Property Text As String = Literals.SearchEllipsis

    Public Property Width As Integer = 240

    Public Property AllowColumnFiltering As Boolean = True

    Public Property AllowColumnSearch As Boolean = True

End Class

<Sql.SDL("TABLE APPEARANCE")>
<Sql.ObsoleteName("APPEARANCE")>
<Sql.DontSerializeDefaultProperties>
Public Class TableAppearanceElement

    Public Property AlternateRowBackground As Boolean = False

    Public Property FocusRow As Boolean = False

    Public Property AllowSorting As Boolean = True

    Public Property MulticolumnSort As Boolean = False

    Public Property ShowColumnLines As Boolean = True

    Public Property ShowRowLines As Boolean = True

    Public Property ShowBorders As Boolean = True

    Public Property ColumnAutoWidth As Boolean = True

    Public Property AllowColumnReordering As Boolean = False
    Public Property AllowColumnResizing As Boolean = True

    Public Property ShowFlatHierarchy As Boolean = False

    Public Property MarkNullStringCells As Boolean = True

    ''' <summary>
    ''' Uses Dictionary.Add, so calling this twice on the same dictionary, or on one that already
    ''' has these keys, throws. The row key expression is always "_Key".
    ''' </summary>
    Public Sub AddConfigurationTo(ByVal dic As Dictionary(Of String, Object))
        With Me
            dic.Add("columnAutoWidth", .ColumnAutoWidth)
            dic.Add("allowColumnResizing", .AllowColumnResizing)
            dic.Add("allowColumnReordering", .AllowColumnReordering)
            dic.Add("showBorders", .ShowBorders)
            dic.Add("showColumnLines", .ShowColumnLines)
            dic.Add("showRowLines", .ShowRowLines)
            dic.Add("rowAlternationEnabled", .AlternateRowBackground)
            dic.Add("focusedRowEnabled", .FocusRow)
            dic.Add("keyExpr", "_Key")

            Dim dicOrd = dic.AddDictionary("sorting")
            ' AllowSorting = False gives "none" whatever MulticolumnSort is. Otherwise True gives
            ' "multiple" and False gives "single".
            If Not .AllowSorting Then
                dicOrd.Add("mode", "none")
            Else
                If .MulticolumnSort Then
                    dicOrd.Add("mode", "multiple")
                Else
                    dicOrd.Add("mode", "single")
                End If
            End If
        End With
    End Sub

End Class
