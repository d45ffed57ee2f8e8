' Turns a resource's ApiData tree into nested lists, dictionaries, objects and scalars by building
' SQL queries and filtering their rows. Get resolves the resource and calls Evaluate, which
' recurses through EvaluateDirectory, EvaluateDictionary and EvaluateObject. Each level pushes its
' predicates onto Stack before querying and pops them afterwards, so a query made at a nested
' level carries the predicates of every enclosing level. GetRows splits those predicates into SQL
' conditions and postponable ones that are checked in memory. Execute looks up each result table
' by its SQL text in DicTables, which lives as long as the context.
Imports Sydadex.Sql

Public Class ApiContext
    Public Property Service As MetadataApiService
    Public Property Request As ApiRequest
    Public Property Stack As New Stack(Of IEnumerable(Of ApiPredicate))

    ''' <summary>
    ''' Keyed by rendered SQL text, so identical queries issued within one context share a lookup
    ''' entry.
    ''' </summary>
    Private DicTables As New StringDictionary(Of DataTable)

    Private Sub New(service As MetadataApiService, req As ApiRequest)
        Me.Service = service
        Me.Request = req
    End Sub

    Public Shared Function [Get](service As MetadataApiService, req As ApiRequest)
        Dim resource = service.GetResource(req)
        Dim ctx As New ApiContext(service, req)
        Return ctx.Evaluate(resource.Data)
    End Function

    ''' <summary>
    ''' The data's own predicate, if any, forms one stack level, so every query under this node is
    ''' narrowed by it. The matching Pop restores the stack for the caller.
    ''' </summary>
    Private Function Evaluate(data As ApiData)
        Dim lst As New List(Of ApiPredicate)
        If data.Predicate IsNot Nothing Then
            lst.Add(New ApiPredicate(data.Predicate))
        End If
        Stack.Push(lst)
        Dim result = EvaluateDirectory(data)
        Stack.Pop()
        Return result
    End Function

    Private Function EvaluateDirectory(data As ApiData)
        ' The column query runs before the kind is checked. It yields Nothing when the data has no
        ' columns.
        Dim rows As IEnumerable(Of DataRow) = GetRows(data)
        Dim dirKind = data.DirectoryKind

        If Not data.IsDirectory Then
            Return EvaluateScalar(data)
        ElseIf dirKind = ApiDirectoryKind.Dictionary Then
            Return EvaluateDictionary(data)
        ElseIf dirKind = ApiDirectoryKind.ObjectArray Then
            Return rows.Select(Function(row) EvaluateObject(data, row)).ToList
        ElseIf dirKind = ApiDirectoryKind.Array Then
            Return rows.Select(Function(dr) dr(0)).ToList
        ElseIf rows IsNot Nothing AndAlso rows.Count = 0 Then
            Return Nothing
        ElseIf rows IsNot Nothing AndAlso rows.Count > 1 Then
            Throw New MultipleRowsNotExpectedApiException
        ElseIf dirKind = ApiDirectoryKind.Object Then
            ' When rows is Nothing, the row passed is Nothing, so every plain property comes out
            ' as Nothing.
            Return EvaluateObject(data, rows?.SingleOrDefault)
        ElseIf dirKind = ApiDirectoryKind.Scalar Then
            Dim dr1 = rows.SingleOrDefault
            Return If(dr1 Is Nothing, Nothing, dr1.ItemOrNothing(0))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Queries the key expression under the current stack predicates. For each key, it pushes a
    ''' predicate built from the expression and that key, then evaluates the first item under it.
    ''' </summary>
    Private Function EvaluateDictionary(data As ApiData) As Object
        Dim query As New QueryBuilder(Service.Catalog)
        Dim columName = "dictionaryKey"
        query.AddColumn(columName, data.Expression)
        Dim dr = GetRows(query)

        Dim dic As New Dictionary(Of Object, Object)

        Dim firstItem As IApiData = data.ActualItems.FirstOrDefault
        For Each row In dr
            Dim dictionaryKey = row(columName)
            Stack.Push({New ApiPredicate(data.Expression, dictionaryKey)})
            Dim value As Object = Nothing
            If firstItem IsNot Nothing Then
                value = Evaluate(firstItem)
            End If

            ' Dictionary.Add throws on a duplicate key, so each key must come back once.
            dic.Add(dictionaryKey, value)
            Stack.Pop()
        Next
        Return dic
    End Function

    Private Function EvaluateScalar(data As ApiData) As Object
        Dim query As New QueryBuilder(Service.Catalog)
        Dim columName = "column"
        query.AddColumn(columName, data.Expression)
        Dim dr = GetRows(query)
        ' More than one row throws. With no rows, row? returns Nothing.
        If dr.Count > 1 Then
            Throw New MultipleRowsNotExpectedApiException
        End If
        Dim row = dr.SingleOrDefault
        Return row?.Item(columName)
    End Function

    Private Function EvaluateObject(data As ApiData, row As DataRow) As ObjectDictionary
        ' One predicate per dimension column, built from the current row. When row is Nothing, the
        ' list is empty and the pushed level adds no filter.
        Dim childrenPredicates As List(Of ApiPredicate) = data.Columns.
                            Where(Function(p) p.IsDimension).ToList.
                            Where(Function(prop) row IsNot Nothing).
                            Select(Function(prop) New ApiPredicate(row, prop)).ToList
        ' For single objects, the row predicates are made non-postponable, so GetRows sends them
        ' to SQL instead of matching them in memory.
        If data.DirectoryKind = ApiDirectoryKind.Object Then
            childrenPredicates.ForEach(Sub(f) f.IsPosponible = False)
        End If
        Stack.Push(childrenPredicates)

        Dim result As New ObjectDictionary
        For Each prop In data.ActualItems.EmptyIfNull
            If prop.Visible Then
                Dim value As Object

                If prop.IsDirectory Then
                    value = Evaluate(prop)
                Else
                    ' Non-directory properties are read from the row by name, and database nulls
                    ' become Nothing.
                    If row Is Nothing OrElse row.IsNull(prop.Name) Then
                        value = Nothing
                    Else
                        value = row.Item(prop.Name)
                    End If
                End If
                result.Add(prop.Name, value)
            End If
        Next

        Stack.Pop()
        Return result
    End Function


    ''' <summary>
    ''' Adds every column by name and expression, then orders by OrderPosition ascending; for
    ''' example, positions 2 and 1 put the column with 1 first. IsDescending defaults to false.
    ''' </summary>
    Private Function GetRows(data As ApiData) As IEnumerable(Of DataRow)
        Dim colums As List(Of ApiData) = data.Columns.ToList
        If colums.Count > 0 Then
            Dim query As New QueryBuilder(Service.Catalog)
            query.TopFilter = data.TopFilter
            For Each col In colums
                query.AddColumn(col.Name, col.Expression)
            Next

            Dim orderQuery As IOrderedEnumerable(Of ApiData) = colums.
                                    Where(Function(c) c.OrderPosition.HasValue).
                                    OrderBy(Function(c) c.OrderPosition.Value)
            For Each orderColumn In orderQuery
                query.AddOrderBy(orderColumn.Name, orderColumn.IsDescending.ByDefaultFalse)
            Next

            Return GetRows(query)
        End If
        Return Nothing
    End Function

    Private Function GetRows(query As QueryBuilder) As IEnumerable(Of DataRow)
        ' Flattens all stack levels into one sequence, with null levels treated as empty.
        Dim navPredicates As IEnumerable(Of ApiPredicate) = Stack.SelectMany(Function(predicates)
                                                                                 Return predicates.EmptyIfNull
                                                                             End Function)
        ' Postponable predicates stay out of WHERE. Each one adds a column under
        ' PostponibleColumnName, and rows are kept only if every Match succeeds.
        Dim lstWhere = navPredicates.Where(Function(pre) pre.IsPosponible).ToList
        ' The other predicates become SQL conditions alongside the request filter expressions.
        Dim exceptePredicates As List(Of Sql.IExpression) = navPredicates.Except(lstWhere).
                                                        Select(Function(pred) pred.Expression).ToList

        Dim filteringExpressions As IEnumerable(Of Sql.IExpression)
        If Request.Filter IsNot Nothing Then
            filteringExpressions = Service.Catalog.GetFilteringExpressions(Request.Filter)
            query.AddPredicates(filteringExpressions)
        End If
        query.AddPredicates(exceptePredicates)
        For Each predi In lstWhere
            query.AddColumn(predi.PostponibleColumnName, predi.ApiData.Expression)
        Next

        ' TrueForAll on an empty list is true, so with no postponed predicates every row is kept.
        Return Execute(query).DataRows.Where(
            Function(dr)
                Return lstWhere.TrueForAll(Function(pred)
                                               Return pred.Match(dr)
                                           End Function)
            End Function).ToList
    End Function

    Private Function Execute(query As QueryBuilder) As DataTable
        ' The rendered SQL is the DicTables key, paired with a factory that runs ExecuteSelect for
        ' the current request.
        Dim sql As String = query.RenreVo
        Dim dt As DataTable = DicTables.GetOrAdd(sql, Function() Service.ExecuteSelect(sql, Request))
        Return dt
    End Function

End Class
