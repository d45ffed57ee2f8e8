' Holds the Column items of a select list. The single-item constructor and Add set each added
' column's Padre to this list, while the enumerable constructor and the Columns setter only copy
' the items in.
Imports System.Collections.Generic

Class ColumnList
    Inherits ScriptNodeList(Of Column)
    Public Sub New(ByVal items As IEnumerable(Of Column))
        Me.Items.AddRange(items)
    End Sub
    Public Sub New()
    End Sub
    Friend Sub Add(ByVal item As Column)
        Items.Add(item)
        item.Padre = Me
    End Sub
    Public Sub New(ByVal item As Column)
        MyBase.New(item)
        item.Padre = Me
    End Sub
    Public Property Columns() As IEnumerable(Of Column)
        Get
            Return Me.Items
        End Get
        Set(ByVal valor As IEnumerable(Of Column))
            ' Clears and refills the existing Items collection in place, so the same collection
            ' object is kept.
            Items.Clear()
            Items.AddRange(valor)
        End Set
    End Property
End Class
