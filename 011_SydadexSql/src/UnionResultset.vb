''' <summary>
''' Renders a UNION or UNION ALL over the queries in QueryTableList. For non-RenreVo output, each
''' query first collects its column names and the names are merged. Each query is then rendered
''' against that merged list so all branches line up, and the results are joined with the keyword
''' inside parentheses.
''' </summary>
Friend Class UnionResultset
       Inherits ResultSet

       Private ReadOnly QueryTableList As QueryTableList
	Private ReadOnly IsUnionAll As Boolean

	Public Sub New(ByVal fromList As QueryTableList, ByVal isUnionAll As Boolean)
		MyBase.New()
		Me.QueryTableList = fromList
		Me.IsUnionAll = isUnionAll
	End Sub

	Public Overrides ReadOnly Property DefaultTableAlias As String
		Get
               Return "a"
           End Get
       End Property

	Friend Overrides Function Code(ByVal config As Config) As SqlString
		Dim strUnionAll As String
		If IsUnionAll Then
			strUnionAll = "UNION ALL"
		Else
			strUnionAll = "UNION"
           End If
           If config.IsRenreVo Then
               ' RenreVo output keeps the keyword before the parenthesised list.
               Return $"{strUnionAll} ({Me.QueryTableList.Code(config)})"
           Else
               ' Hay que normalizar todas las SELECT, una a una:

               Dim tables = Me.QueryTableList.Items
               ' Must run before the merge below, which reads each query's ColumnNames. A query
               ' without names contributes none.
               tables.ForEach(Sub(i) i.TryGetColumnNames(config))

               Dim sb As New Text.StringBuilder
               sb.AppendLine("(")

               ' Names from all queries are merged with case-insensitive duplicates removed, so
               ' (Id, Name) and (id, Code) yield three names.
               Dim allColumnNames As List(Of String) = tables.SelectMany(Function(t) t.ColumnNames.EmptyIfNull).DistinctInsensitive.ToList
               Dim n = 1
               Dim lstOut As New List(Of String)
               For Each t In Me.QueryTableList.Items
                   ' n passes each query's 1-based position.
                   lstOut.Add(t.SelectColumns(allColumnNames, n, config))
                   n += 1
               Next


               sb.AppendLine(lstOut.Join($"{strUnionAll} ").TrimAllWhitespace.TabuladoTalCual)
               sb.Append(")")
               Return sb.ToString
           End If
       End Function

   End Class
