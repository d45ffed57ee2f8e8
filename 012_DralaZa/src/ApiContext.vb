' Turns an API resource definition into nested lists, dictionaries, objects and scalar values by
' building and running SQL queries. Evaluation recurses through the data tree, and each nesting
' level pushes a group of predicates onto Stack before querying and pops it afterwards. Every
' query is therefore filtered by all enclosing levels. GetRows merges those predicates with the
' request filter. Postponible predicates become extra selected columns and are matched in memory
' after execution. Execute keeps result tables keyed by SQL text, so a repeated query in one
' context reuses its table.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Text.Json

Public Class ApiContext

	Public Property Service As ApiService
	Public Property Request As ApiRequest
	''' <summary>
	''' Each entry holds the predicates of one nesting level; pushes and pops are paired in
	''' Evaluate, EvaluateDictionary and EvaluateObject, so a missing Pop would leak filters into
	''' sibling queries.
	''' </summary>
	Public Property Stack As New Stack(Of IEnumerable(Of ApiPredicate))
	Private DicTables As New StringDictionary(Of DataTable)

	Private Sub New(ByVal service As ApiService, req As ApiRequest)
		Me.Service = service
		Me.Request = req
	End Sub

	''' <summary>
	''' A new context per call means the stack and table cache start empty for each request.
	''' </summary>
	Public Shared Function [Get](ByVal service As ApiService, req As ApiRequest) As Object
		Dim resource = service.GetResource(req)
		Dim evaluator = New ApiContext(service, req)
		Return evaluator.Evaluate(resource.Data)
	End Function

	Private Function Evaluate(ByVal data As ApiData) As Object
		Dim list = New List(Of ApiPredicate)
		' An empty list is pushed even without a predicate so the later Pop stays balanced.
		If data.Predicate IsNot Nothing Then list.Add(New ApiPredicate(data.Predicate))
		Stack.Push(list)
		Dim val = EvaluateDirectory(data)
		Stack.Pop()
		Return val
	End Function

	Private Function EvaluateDirectory(ByVal data As ApiData) As Object
		' Case order matters: collection kinds return whatever the row count is, while the
		' single-value kinds below reject more than one row. For example, Simple with 0 rows gives
		' Nothing and with 2 rows throws.
		Dim rows = GetRows(data)
		Select Case True
			Case Not data.IsDirectory : Return Me.EvaluateScalar(data)
			Case data.DirectoryKind = ApiDirectoryKind.Dictionary : Return EvaluateDictionary(data)
			Case data.DirectoryKind = ApiDirectoryKind.ArrayAssociative : Return rows.Select(Function(row) EvaluateObject(data, row)).ToList
			Case data.DirectoryKind = ApiDirectoryKind.Array : Return rows.Select(Function(dr) dr(0)).ToList
			' When rows is Nothing (no columns), the comparison yields Nothing, which does not
			' match True, so control falls to Else.
			Case rows?.Count = 0 : Return Nothing
			Case rows?.Count > 1 : Throw New MultipleRowsNotExpectedApiException
			Case Else
				Select Case data.DirectoryKind
					Case ApiDirectoryKind.Associative : Return Me.EvaluateObject(data, rows?.SingleOrDefault)
					Case ApiDirectoryKind.Simple : Return rows?.SingleOrDefault?.ItemOrNothing(0)
					Case Else : Return Nothing
				End Select
		End Select
	End Function

	Private Function EvaluateDictionary(ByVal data As ApiData) As Object
		Dim query = New QueryBuilder
		Const key = "dictionaryKey"
		query.AddColumn(key, data.Expression)
		' Duplicate keys across rows make dic.Add throw.
		Dim rows = GetRows(query)
		Dim dic = New Dictionary(Of Object, Object)

		Dim iData = data.ActualItems.FirstOrDefault
		For Each iRow In rows
			Dim rowKey = iRow(key)
			' This row's key is pinned as a predicate, so the item evaluation sees only rows for
			' that key.
			Stack.Push({New ApiPredicate(data.Expression, rowKey)})
			Dim val As Object = Nothing
			' Only the first item supplies values; with no items every key maps to Nothing.
			If iData IsNot Nothing Then val = Me.Evaluate(iData)
			dic.Add(rowKey, val)
			Stack.Pop()
		Next
		Return dic
	End Function

	Private Function EvaluateScalar(ByVal data As ApiData) As Object
		Dim query = New QueryBuilder
		Const column = "column"
		query.AddColumn(column, data.Expression)
		Dim rows = GetRows(query)
		' Zero rows gives Nothing through SingleOrDefault.
		If rows.Count > 1 Then Throw New MultipleRowsNotExpectedApiException
		Return rows.SingleOrDefault()?.Item(column)
	End Function

	Private Function EvaluateObject(ByVal data As ApiData, ByVal row As DataRow) As ObjectDictionary
		' One predicate per dimension column of the current row; none when row is Nothing.
		Dim predicates = data.Columns.Where(Function(p) p.IsDimension).Where(Function(prop) row IsNot Nothing).
		  Select(Function(prop) New ApiPredicate(row, prop)).ToList()

		' Associative predicates go into the SQL instead of being matched after execution.
		If data.DirectoryKind = ApiDirectoryKind.Associative Then predicates.ForEach(Sub(f) f.IsPosponible = False)
		Stack.Push(predicates)

		Dim dic = New ObjectDictionary
		For Each iColumn In EmptyIfNull(data.ActualItems)
			If iColumn.Visible Then
				Dim val1 As Object
				If iColumn.IsDirectory Then
					val1 = Me.Evaluate(iColumn)
				Else
					' Plain columns are read from the current row, with DBNull mapped to Nothing.
					val1 = If(row Is Nothing OrElse row.IsNull(iColumn.Name), Nothing, row.Item(iColumn.Name))
				End If
				dic.Add(iColumn.Name, val1)
			End If
		Next
		Stack.Pop()
		Return dic
	End Function

	Private Function GetRows(ByVal data As ApiData) As IEnumerable(Of DataRow)
		Dim columns = data.Columns.ToList
		' Without columns no query runs and Nothing is returned.
		If columns.Count > 0 Then
			Dim query = New QueryBuilder
			query.Top = data.Top
			For Each iColumn In columns
				query.AddColumn(iColumn.Name, iColumn.Expression)
			Next
			' Sort columns follow ascending OrderPosition; columns without one are not ordered.
			For Each iColumn In columns.Where(Function(c) c.OrderPosition.HasValue).OrderBy(Function(c) c.OrderPosition.Value)
				query.AddOrderBy(iColumn.Name, iColumn.IsDescending.ByDefaultFalse)
			Next
			Return GetRows(query)
		End If
		Return Nothing
	End Function

	Private Function GetRows(ByVal query As QueryBuilder) As IEnumerable(Of DataRow)
		Dim allPredicates = Stack.SelectMany(Function(predicates) EmptyIfNull(predicates))
		Dim posponiblePredicates = allPredicates.Where(Function(pre) pre.IsPosponible).ToList
		' Regular predicates are passed as SQL expressions; the postponible ones are handled
		' below.
		Dim regularPredicates = allPredicates.Except(posponiblePredicates).Select(Function(pred) pred.Expression).ToList

		If Me.Request.Filter IsNot Nothing Then
			Dim filterExpressions = Me.Service.Catalog.GetFilteringExpressions(Me.Request.Filter)
			query.AddPredicates(filterExpressions)
		End If

		query.AddPredicates(regularPredicates)

		For Each iPosponible In posponiblePredicates
			' Each postponible expression is selected as a column so Match can compare it per row.
			query.AddColumn(iPosponible.PostponibleColumnName, iPosponible.ApiData.Expression)
		Next

		Dim result = Me.Execute(query)
		' With no postponible predicates, TrueForAll on an empty list keeps every row.
		Return result.DataRows.Where(Function(dr) posponiblePredicates.TrueForAll(Function(pred) pred.Match(dr))).ToList
	End Function

	Private Function Execute(ByVal query As QueryBuilder) As DataTable
		Dim sql = query.RenreVo
		' The SQL text is the cache key, so identical queries run once per context.
		Return DicTables.GetOrAdd(sql, Function() Me.Service.ExecuteSelect(sql, Me.Request))
	End Function

End Class
