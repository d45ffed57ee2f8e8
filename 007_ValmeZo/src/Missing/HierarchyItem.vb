Imports Sydadex.Sql

''' <summary>
''' A member of a Hierarchy: a parent-child node (its id values, name, tooltip and position read from
''' the list-of-values row) or a level value of a balanced hierarchy (its rows at the last level).
''' </summary>
Public Class HierarchyItem

    Public Sub New(hierarchy As Hierarchy)
        Me.Hierarchy = hierarchy
    End Sub

    Public ReadOnly Property Hierarchy As Hierarchy
    Public Property IdValues As IEnumerable(Of Object)
    Public Property Name As Object
    Public Property Tooltip As Object
    Public Property Position As Object
    Public Property Rows As List(Of DataRow)
    Public ReadOnly Property Parent As HierarchyItem

    Private _Items As List(Of HierarchyItem)
    Public Property Items As List(Of HierarchyItem)
        Get
            Return _Items
        End Get
        Set(value As List(Of HierarchyItem))
            _Items = value
            For Each child In value.EmptyIfNull
                child._Parent = Me
            Next
        End Set
    End Property

    ''' <summary>
    ''' This item and all the items under it.
    ''' </summary>
    Public ReadOnly Property AllItems As IEnumerable(Of HierarchyItem)
        Get
            Return {Me}.Concat(Items.EmptyIfNull.SelectMany(Function(i) i.AllItems))
        End Get
    End Property

    ''' <summary>
    ''' The items above this one, the nearest first.
    ''' </summary>
    Public ReadOnly Property AllParents As IEnumerable(Of HierarchyItem)
        Get
            Dim result As New List(Of HierarchyItem)
            Dim p = Parent
            Do While p IsNot Nothing
                result.Add(p)
                p = p.Parent
            Loop
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The rows of this item and of all the items under it.
    ''' </summary>
    Public ReadOnly Property AllRows As IEnumerable(Of DataRow)
        Get
            Return AllItems.SelectMany(Function(i) i.Rows.EmptyIfNull)
        End Get
    End Property

    ''' <summary>
    ''' True when the row is one of the item's rows, or its hierarchy columns hold the item's ids.
    ''' </summary>
    Public Function MatchRow(row As DataRow) As Boolean
        If Rows IsNot Nothing AndAlso Rows.Contains(row) Then Return True
        Return IdValues IsNot Nothing AndAlso row.MatchColumns(Hierarchy.HierarchyColumns, IdValues)
    End Function

    ''' <summary>
    ''' The item's name on its own line, indented three spaces a level, followed by its items.
    ''' </summary>
    Public ReadOnly Property ToText As String
        Get
            Dim txt As New System.Text.StringBuilder
            txt.Append(New String(" "c, AllParents.Count * 3)).Append(Name?.ToString).AppendLine()
            For Each i In Items.EmptyIfNull
                txt.Append(i.ToText)
            Next
            Return txt.ToString
        End Get
    End Property

End Class
