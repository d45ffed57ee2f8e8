Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

''' <summary>
''' The kind of a catalog item (folder, filter, indicator, dimension), its shortcut target and its
''' name with guid, as the catalog, query and panel code reads them.
''' </summary>
Partial Public Module ExtensionesDeBusinessItem

    ''' <summary>
    ''' A folder is an item with no definition (as a cube item with no expression).
    ''' </summary>
    <Extension()>
    Function EsCarpeta(bi As IBusinessItem) As Boolean
        Return bi IsNot Nothing AndAlso bi.Definition Is Nothing
    End Function

    ''' <summary>
    ''' A filter is an item whose definition is a predicate.
    ''' </summary>
    <Extension()>
    Function EsFiltro(bi As IBusinessItem) As Boolean
        If bi?.Definition Is Nothing Then Return False
        Dim t = bi.Definition.GetType
        While t IsNot Nothing
            If t.Name = "Predicate" OrElse t.Name = "PredicateList" Then Return True
            t = t.BaseType
        End While
        Return False
    End Function

    ''' <summary>
    ''' An indicator is an item whose definition is a measure (an aggregate).
    ''' </summary>
    <Extension()>
    Function EsIndicador(bi As IBusinessItem) As Boolean
        If bi?.Definition Is Nothing OrElse bi.EsFiltro Then Return False
        Dim m = bi.Definition.GetType.GetMethod("EsIndicador", Type.EmptyTypes)
        Return m IsNot Nothing AndAlso CBool(m.Invoke(bi.Definition, Nothing))
    End Function

    <Extension()>
    Function EsDimension(bi As IBusinessItem) As Boolean
        Return bi IsNot Nothing AndAlso Not bi.EsCarpeta AndAlso Not bi.EsFiltro AndAlso Not bi.EsIndicador
    End Function

    ''' <summary>
    ''' The item a shortcut points to (by ShortcutTargetGuid in its catalog); the item itself otherwise.
    ''' </summary>
    <Extension()>
    Function ActualBusinessItem(bi As IBusinessItem) As ICommonBusinessItem
        Dim common = TryCast(bi, ICommonBusinessItem)
        If common Is Nothing OrElse String.IsNullOrEmpty(common.ShortcutTargetGuid) OrElse bi.Catalog Is Nothing Then Return common
        Dim target = AllItemsOf(bi.Catalog.Items).FirstOrDefault(Function(i) i.Guid = common.ShortcutTargetGuid)
        Return If(TryCast(target, ICommonBusinessItem), common)
    End Function

    ''' <summary>
    ''' The name that finds the item in an expression by its guid: the guid bracketed, the name when
    ''' it has none.
    ''' </summary>
    <Extension()>
    Function NameWithGuid(bi As IBusinessItem) As String
        Return If(bi.Guid, bi.Name).EncorchetaSiToca
    End Function

    Private Iterator Function AllItemsOf(items As IEnumerable(Of IBusinessItem)) As IEnumerable(Of IBusinessItem)
        If items Is Nothing Then Return
        For Each i In items
            Yield i
            For Each s In AllItemsOf(i.Items)
                Yield s
            Next
        Next
    End Function

    ''' <summary>Every business item of the catalog, each followed by its descendants (pre-order).</summary>
    <Extension> Public Function AllBusinessItems(cat As ICatalog) As IEnumerable(Of ICommonBusinessItem)
        Return cat.Items.EmptyIfNull.SelectMany(Function(bi) bi.AllBusinessItems)
    End Function

    ''' <summary>Another business item of its catalog has an equivalent name (UniqueName then adds the guid).</summary>
    <Extension> Public Function IsDuplicate(bi As IBusinessItem) As Boolean
        Return bi.Catalog IsNot Nothing AndAlso
            bi.Catalog.AllBusinessItems.Any(Function(other) other IsNot bi AndAlso other.Name.EsEquivalente(bi.Name))
    End Function

End Module
