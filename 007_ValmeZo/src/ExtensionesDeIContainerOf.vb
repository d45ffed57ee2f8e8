' Extension methods over IContainer(Of T) that edit a container's Items and walk nested
' containers. Each edit builds a new sequence from the current Items and assigns it back, rather
' than changing a list in place. The traversal methods recurse into children that are themselves
' containers. FindParentOf searches depth-first for the container that directly holds an item, and
' the other iterators flatten the tree in pre-order.
Imports Sydadex.Sql

Public Module ExtensionesDeIContainerOf
    <Runtime.CompilerServices.Extension()>
    Public Sub AddItem(Of T)(container As IContainer(Of T), o As T)
        container.Items = container.Items.EmptyIfNull.Attach(o)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub InsertItem(Of T)(container As IContainer(Of T), o As T, posicion As T)
        Dim w = container.Items.EmptyIfNull.ToList()
        ' IndexOf gives -1 when posicion is absent, so o goes to index 0. Otherwise o goes right
        ' after the first match: for [a,b] with posicion a, the index is 1 and the result is
        ' [a,o,b].
        w.Insert(w.IndexOf(posicion) + 1, o)
        container.Items = w
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub ReplaceItem(Of T)(container As IContainer(Of T), newItem As T, oldItem As T)
        Dim w = container.Items.ToList()
        ' Inserting at oldItem's index pushes oldItem one slot right, and Remove then drops its
        ' first occurrence, so newItem takes its place. If oldItem is absent, the index -1 makes
        ' List.Insert throw.
        w.Insert(w.IndexOf(oldItem), newItem)
        w.Remove(oldItem)
        container.Items = w
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub RemoveItem(Of T)(container As IContainer(Of T), o As T)
        ' Every element IsEqual to o is dropped, not just the first. Items becomes a deferred
        ' query over the old sequence.
        container.Items = container.Items.Where(Function(obj) Not obj.IsEqual(o))
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function FindParentOf(Of T As IContainer(Of T))(container As IContainer(Of T), item As T) As IContainer(Of T)

        ' Returning Nothing when the container is the item means an item is never reported as its
        ' own parent.
        If container.Items.IsNullOrEmpty OrElse container.Equals(item) Then
            Return Nothing
        ElseIf container.Items.Contains(item) Then
            Return container
        Else
            ' The first child subtree, in order, that holds the item wins.
            For Each i In container.Items
                Dim parent = FindParentOf(i, item)
                If parent IsNot Nothing Then Return parent
            Next
            Return Nothing
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function FindParentOf(Of T As IContainer(Of T))(items As IEnumerable(Of IContainer(Of T)), itemToFindParent As T) As IContainer(Of T)

        If items IsNot Nothing Then
            For Each i In items
                Dim parent = FindParentOf(i, itemToFindParent)
                If parent IsNot Nothing Then Return parent
            Next
        End If
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllItems(Of T)(container As IContainer(Of T)) As IEnumerable(Of T)
        ' A container that is also a T is yielded before its contents.
        If TypeOf container Is T Then
            Yield CType(CObj(container), T)
        End If
        ' A Nothing container yields nothing, and null children are skipped.
        For Each c In (container?.Items).EmptyIfNull.SkipNulls

            ' Child containers are expanded recursively rather than yielded here, and appear only
            ' through the check at the top of that call.
            If TypeOf c Is IContainer(Of T) Then
                For Each item In ExtensionesDeObject_Sql.Cast(Of IContainer(Of T))(c).AllItems()
                    Yield item
                Next
            Else
                Yield c
            End If
        Next
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllDescendants(Of T As IContainer(Of T))(container As IContainer(Of T)) As IEnumerable(Of T)
        ' The container itself is not yielded, and each item precedes its own descendants.
        For Each item In container.Items.EmptyIfNull
            Yield item
            For Each item2 In item.AllDescendants
                Yield item2
            Next
        Next
    End Function


    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllContainerItems(Of T)(container As IContainer(Of T)) As IEnumerable(Of IContainer(Of T))
        ' Non-container children are never yielded; only containers are.
        Yield container
        For Each c In container.Items.EmptyIfNull.SkipNulls
            If TypeOf c Is IContainer(Of T) Then
                For Each p In ExtensionesDeObject_Sql.Cast(Of IContainer(Of T))(c).AllContainerItems
                    Yield p
                Next
            End If
        Next
    End Function


    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllItems(Of T As IContainer(Of T))(items As IEnumerable(Of IContainer(Of T))) As IEnumerable(Of T)

        If items IsNot Nothing Then
            ' A Nothing collection yields nothing.
            For Each i In items
                For Each item In i.AllItems
                    Yield item
                Next
            Next
        End If

    End Function

End Module
