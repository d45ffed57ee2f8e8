''' <summary>
''' Groups data items in a script node list seeded with one item, and copies that item's type. An
''' item with no table name is named "default", so a collection built from a bare query holds one
''' DataTable item under that name.
''' </summary>
Class DataCollection
    Inherits ScriptNodeList(Of DataItem)
    Implements IDataCollection

    Public Sub New(table As DataItem)
        MyBase.New(table)
        Me.DataItemType = table.DataItemType
        If table.Table Is Nothing Then table.Table = ToIdentifier("default")
    End Sub

    Public Sub New(query As IQueryStatement)
        Me.New(New DataItem(query, DataItemType.DataTable))
    End Sub


    Public Property DataItemType As DataItemType Implements IDataCollection.DataItemType
    Public ReadOnly Property Tables As IEnumerable(Of IDataItem) Implements IDataCollection.Tables
        Get
            Return Items
        End Get
    End Property

End Class
