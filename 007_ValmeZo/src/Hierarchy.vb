' Builds trees of HierarchyItem from DataRow sets, either parent-child (each row's parent column
' points to another row's id) or balanced (one tree level per query column). A parent-child tree
' can be rebuilt against another DataTable, keeping only branches that match rows there. The
' lookup members flatten every tree through AllItems.
Imports Sydadex.Sql

Public Class Hierarchy : Inherits List(Of HierarchyItem)

    Sub New(items As IEnumerable(Of HierarchyItem))
        Call Me.AddRange(items)
    End Sub
    Sub New(bi As ICommonBusinessItem)
        Me.New(bi, bi.GetLovDataTable)
    End Sub
	Sub New(bi As ICommonBusinessItem, lovTable As DataTable)
		' Only one hierarchy column is set here, which the rebuild constructor relies on because
		' it calls Single on HierarchyColumns.
		Me.HierarchyColumns = {bi.IdColumnAlias}
		Dim rows = lovTable.DataRows
		Call Me.AddRange(Me.CreateParentChildHierarchy(rows))
	End Sub
	Sub New(ref As Hierarchy, table As DataTable)
		Me.HierarchyColumns = ref.HierarchyColumns
		Call Me.AddRange(Me.CreateParentChildHierarchy(ref, table))
	End Sub
	Sub New(dt As DataTable, columns As IEnumerable(Of QueryColumn))
		' Each query column becomes one level, in the order given.
		Me.HierarchyColumns = (From c In columns Select c.FieldName).ToList
		Me.IsBalancedHierarchy = True
		Call Me.AddRange(Me.CreateBalancedHierarchy(dt.DataRows, columns))
	End Sub

	Private Function CreateParentChildHierarchy(rows As IEnumerable(Of DataRow)) As IEnumerable(Of HierarchyItem)
		' Roots are rows whose parent column holds DBNull.
		Return Me.CreateParentChildHierarchy(rows, DBNull.Value)
	End Function

	''' <summary>
	''' Representación de las listas como texto
	''' </summary>
	''' <remarks>Utilizado para poder comprobar visualmente las listas de jerarquías en el debugger</remarks>
	Public ReadOnly Property ToText As String
		Get
			Dim txt As New System.Text.StringBuilder
			For Each i In Me
				txt.Append(i.ToText)
			Next
			Return txt.ToString
		End Get
	End Property

	''' <summary>
	''' Devuelve todas las HierarchyItem de las diferentes jerarquías que almacena esta Hierarchy. 
	''' </summary>
	Public ReadOnly Property AllItems As IEnumerable(Of HierarchyItem)
		Get
			Return Me.SelectMany(Function(i) i.AllItems)
		End Get
	End Property

	Public Function GetItemByName(name As String) As HierarchyItem
		Return Me.AllItems.Where(Function(i) i.Name?.ToString = name).FirstOrDefault
	End Function

	Public Overridable Function GetAffectedItemsBy(rows As IEnumerable(Of DataRow)) As IEnumerable(Of HierarchyItem)
		' An item is included when it matches at least one of the rows.
		Return Me.AllItems.Where(Function(item) rows.Any(Function(r) item.MatchRow(r))).Select(Function(item) item)
	End Function

	Public Function ListOfValues() As List(Of Object)
		Return Me.AllItems.Select(Function(item) item.Name).ToList
	End Function

	Private Iterator Function CreateParentChildHierarchy(rows As IEnumerable(Of DataRow), parentId As Object) As IEnumerable(Of HierarchyItem)
		Dim idColumn As String = Nothing
		Dim hasParent As Boolean
		idColumn = SpecialColumnNames.IdParent.DescriptionAttribute
		' With no rows, or no parent column, hasParent is False and every row becomes a top-level
		' item with no children.
		hasParent = rows.FirstOrDefault?.Table.GetColumnByName(idColumn) IsNot Nothing
		Dim _rows = rows.Where(Function(r) hasParent = False OrElse r(idColumn).Equals(parentId))
		For Each r In _rows
			Dim id = r(SpecialColumnNames.Id.DescriptionAttribute)
			' Rows with a DBNull id are skipped, along with any children they would have had.
			If id IsNot DBNull.Value Then
				Dim item = New HierarchyItem(Me) With {
				.IdValues = {id},
				.Name = r(SpecialColumnNames.Item.DescriptionAttribute),
				.Tooltip = id,
				.Position = r( _
				     If(r.Table.ContainsColumn(SpecialColumnNames.Order.DescriptionAttribute),
					 SpecialColumnNames.Order.DescriptionAttribute,
					 SpecialColumnNames.Item.DescriptionAttribute))}
				If hasParent Then
					' The current row is excluded before recursing with its id as the parent, so
					' children are the rows whose parent column equals this id.
					Dim _pRows = rows.Except({r}).ToList
					item.Items = Me.CreateParentChildHierarchy(_pRows, id).ToList
				End If
				Yield item
			End If
		Next
	End Function
	Private Iterator Function CreateParentChildHierarchy(items As List(Of HierarchyItem), dt As DataTable) As IEnumerable(Of HierarchyItem)
		' Single throws unless exactly one hierarchy column is set.
		Dim idColumn = Me.HierarchyColumns.Single
		For Each i In items
			Dim value = i.IdValues.Single
			Dim item = New HierarchyItem(Me) With {
					  .Name = i.Name,
					  .Tooltip = i.Tooltip,
					  .Position = i.Position,
					  .Items = Me.CreateParentChildHierarchy(i.Items, dt).ToList,
					  .Rows = dt.DataRows.Where(Function(dr) dr.MatchColumn(idColumn, value)).ToList}
			' Items whose AllRows is null or empty are dropped, which prunes branches that have no
			' matching rows in dt.
			If Not item.AllRows.IsNullOrEmpty Then
				Yield item
			End If
		Next
	End Function

	Public Property HierarchyColumns As IEnumerable(Of String)
	Private Iterator Function CreateBalancedHierarchy(rows As IEnumerable(Of DataRow), levels As IEnumerable(Of QueryColumn)) As IEnumerable(Of HierarchyItem)
		Dim count = levels.Count
		' Recursion ends when no levels remain, and that empty result marks the previous level as
		' the leaf.
		If count > 0 Then
			Dim c = levels.First
			Dim columnName = c.FieldName
			Dim values = rows.DistinctValues(columnName).Ordered
			' When the business item defines an LOV order, values are sorted by their position in
			' ListOfValues instead of by value.
			If c.BusinessItem?.LovOrderBy IsNot Nothing AndAlso c.ListOfValues IsNot Nothing Then
				values = values.OrderBy(Function(v) c.ListOfValues.IndexOf(v))
			End If
			For Each value In values
				Dim childRows = rows.Where(Function(r) r(columnName).Equals(value)).ToList
				Dim item = New HierarchyItem(Me) With {
						   .Name = value,
						   .Items = Me.CreateBalancedHierarchy(childRows, levels.Skip(1)).ToList.NullIfEmpty}
				' Only leaf items, whose Items became Nothing, hold the grouped rows.
				If item.Items Is Nothing Then item.Rows = childRows
				' A DBNull level value that has children is replaced by those children. For
				' example, with levels Region and City, a row with Region null and City X puts X
				' at the top level.
				If value Is DBNull.Value And Not item.Items.IsNullOrEmpty Then
					For Each i In item.Items
						Yield i
					Next
				Else
					Yield item
				End If
			Next
		End If
	End Function

	''' <summary>
	''' Set to True only by the constructor that takes query columns.
	''' </summary>
	Public Property IsBalancedHierarchy As Boolean

End Class
