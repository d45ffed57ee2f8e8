' Builds a tree of identified, named nodes from a DataTable whose rows carry an id, a parent id
' and a name, then answers lookups and row filters against it. The table constructor makes an
' id-less root whose children are the rows with no parent id, and each node recursively claims the
' rows pointing at its id. The copy constructor rebuilds a tree, keeping only branches that still
' match rows of another table. Subtree queries all go through AllItems, a depth-first walk that
' skips the id-less root, and AllIds caches the ids it yields.
Imports Sydadex.Sql

Public Class HierarchicalValue

    Public ReadOnly Property BusinessItem As ICommonBusinessItem
    Public ReadOnly Property Parent As HierarchicalValue
    Public ReadOnly Property Id As Object
    Public ReadOnly Property Name As Object
    Public ReadOnly Property Items As List(Of HierarchicalValue)

    'Esto es para que funcione el databinder cuando el nivel es cero
    Public Sub New(ByVal ref As HierarchicalValue, table As DataTable)
        Me.New(ref, table, Nothing)
    End Sub

    ''' <summary>
    ''' Copies ref but keeps only children whose subtree ids match at least one row of table; the
    ''' new children point back to this copy as parent, so ancestor walks stay within the copied
    ''' tree.
    ''' </summary>
    Private Sub New(ByVal ref As HierarchicalValue, table As DataTable, parent As HierarchicalValue)

        Me.BusinessItem = ref.BusinessItem
        Me.Name = ref.Name
        Me.Id = ref.Id
        Me.Parent = parent
        Me.Items = ref.Items _
                    .Where(Function(i) i.GetRowsFrom(table).IsNotNullOrEmpty()) _
                    .Select(Function(i) New HierarchicalValue(i, table, Me)) _
                    .ToList()

    End Sub

    'Esto se usa para todos los niveles salvo el cero, al cual no se lo encuentra en funcione de la propiedad ID
    Public Sub New(ByVal dt As DataTable, ByVal bi As ICommonBusinessItem)

        Me.BusinessItem = bi

        ' Rows with a null id are dropped before building, so they can never become nodes or
        ' parents.
        Dim rows = dt _
                    .DataRows() _
                    .Where(Function(r) Not r.IsNull(SpecialColumnNames.Id.DescriptionAttribute())) _
                    .ToList()

        Dim parents = rows _
                        .Where(Function(r) r.IsNull(SpecialColumnNames.IdParent.DescriptionAttribute()))


        ' Each top-level row becomes a child of this id-less root, which AllItems later skips.
        Me.Items = parents _
                    .Select(Function(r) New HierarchicalValue(bi, r, Me, rows)) _
                    .ToList()

    End Sub

    Private Sub New(ByVal bi As ICommonBusinessItem, ByVal row As DataRow, ByVal parent As HierarchicalValue, ByVal validRows As IEnumerable(Of DataRow))

        Me.BusinessItem = bi
        Me.Parent = parent
        Me.Id = row(SpecialColumnNames.Id.DescriptionAttribute())
        Me.Name = row(SpecialColumnNames.Item.DescriptionAttribute())


        ' The node's own row is removed from the candidates passed down, so a row whose parent id
        ' equals its own id is not nested under itself.
        Dim children = validRows _
                                    .Except({row}) _
                                    .ToList()

        Me.Items = children _
                    .Where(Function(r) r(SpecialColumnNames.IdParent.DescriptionAttribute()).Equals(Me.Id)) _
                    .Select(Function(r) New HierarchicalValue(bi, r, Me, children)) _
                    .ToList()

    End Sub

    ''' <summary>
    ''' Filled on the first read of AllIds and then reused, so it reflects the tree as it was at
    ''' that moment.
    ''' </summary>
    Private _AllIds As IEnumerable(Of Object)
    Public ReadOnly Property AllIds As HashSet(Of Object)
        Get
            If _AllIds Is Nothing Then
                _AllIds = New HashSet(Of Object)(AllItems.Select(Function(i) i.Id))
            End If
            Return _AllIds
        End Get
    End Property

    Public Function GetItemByName(name As String) As HierarchicalValue
        ' Returns the first match in depth-first order, so a parent wins over its descendants.
        Return AllItems.Where(Function(i) i.Name.ToString() = name).FirstOrDefault
    End Function

    Public Function GetItemById(id As Object) As HierarchicalValue
        Return AllItems.Where(Function(i) id.Equals(i.Id)).FirstOrDefault
    End Function

    Public Function GetOwnRowsFrom(dt As DataTable) As IEnumerable(Of DataRow)

        Dim colname = BusinessItem.IdColumnAlias()
        Return dt.DataRows.Where(Function(dr) Me.IsId(dr(colname)))

    End Function

    ''' <summary>
    ''' Matches rows whose id column holds the id of this node or of any descendant; GetOwnRowsFrom
    ''' matches only this node's id.
    ''' </summary>
    Public Function GetRowsFrom(dt As DataTable) As IEnumerable(Of DataRow)

        Dim colname = BusinessItem.IdColumnAlias()
        Return dt.DataRows.Where(Function(dr) Me.AllIds.Contains(dr(colname)))

    End Function

    Private Function IsId(id As Object) As Boolean
        Return ExtensionesDeObject.IsEqual(id, Me.Id)
    End Function

    Public Function GetAffectedItemsFrom(rows As IEnumerable(Of DataRow)) As IEnumerable(Of HierarchicalValue)

        ' For each row with a non-null id, finds the first node in the subtree with that id; rows
        ' that match no node are dropped, and each node is returned once, in order of first
        ' appearance.
        Dim colname = BusinessItem.IdColumnAlias
        Dim items = AllItems.ToList()
        Return rows _
            .Where(Function(row) Not row.IsNull(colname)) _
            .Select(Function(row) New With {.row = row, .id = row(colname)}) _
            .Select(Function(x) New With {
                               .row = x.row,
                               .id = x.id,
                               .item = items.FirstOrDefault(Function(i) i.IsId(x.id))
                           }) _
            .Select(Function(x) x.item) _
            .SkipNulls() _
            .Distinct()

    End Function

    Public Function NamesHierarchy() As String

        Dim sb As New Text.StringBuilder
        For Each elem In Me.AllItems
            ' Indent is two spaces per ancestor, and the id-less root counts, so a top-level node
            ' gets two spaces and its child four.
            sb.Append(New String(" "c, elem.AllAncestors.Count * 2))
            sb.AppendLine(elem.Name)
        Next
        Return sb.ToString()

    End Function

    Public ReadOnly Property Filter As String
        Get
            ' Builds a condition of the form column IN (id1,id2,...) from every id in this
            ' subtree.
            Return $"{BusinessItem.IdColumn.RenreVo()} IN ({AllIds.Select(Function(s) s.SydadexSerialize).JoinComma()})"
        End Get
    End Property

    Public ReadOnly Iterator Property AllAncestors As IEnumerable(Of HierarchicalValue)
        Get
            ' Yields the nearest parent first and stops after the topmost node, which is the
            ' id-less root for trees built from a table.
            Dim current = Me.Parent
            Do While current IsNot Nothing
                Yield current
                current = current.Parent
            Loop
        End Get
    End Property

    Public ReadOnly Iterator Property AllItems As IEnumerable(Of HierarchicalValue)
        Get
            ' The root built from a table has no id, so it is left out while its descendants are
            ' still yielded.
            If Me.Id IsNot Nothing Then
                Yield Me
            End If
            For Each child In Me.Items
                For Each descendant In child.AllItems
                    Yield descendant
                Next
            Next
        End Get
    End Property

End Class
