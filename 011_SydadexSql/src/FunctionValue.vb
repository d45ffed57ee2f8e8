''' <summary>
''' Represents a function call with its name, its arguments and an optional OVER or WITHIN GROUP
''' clause, and either generates code for it or evaluates it. Code can develop an aggregate into an
''' alias stored in the config's Bag, rewrite a one-argument aggregate under column filters as an
''' aggregate over CASE WHEN, or defer to the function name's own code. Evaluate hands crono
''' functions to their name object, computes main aggregates in memory over the config's DataTable
''' rows through Apply, and otherwise runs a query. The OVER properties combine the explicit clause
''' with one carried by a window argument to decide whether the call acts as a window function.
''' </summary>
Friend Class FunctionValue
	Inherits Value
	Friend ReadOnly OverClause As OverWindowClause
	Friend ReadOnly FunctionArguments As FunctionArguments
	Friend ReadOnly FunctionName As FunctionName
	Friend ReadOnly WithInGroup As WithInGroup

	Public Sub New(Name As FunctionName)
		Me.New(Name, New FunctionArguments)
	End Sub
	Public Sub New(Name As FunctionName, arguments As FunctionArguments, within As WithInGroup)
		Me.New(Name, arguments)
		Me.WithInGroup = within
	End Sub

	Public Sub New(Name As FunctionName, arguments As FunctionArguments, over As OverWindowClause)
		Me.New(Name, arguments)
		Me.OverClause = over
	End Sub
	Public Function Name() As String
		Return Me.FunctionName.FullName
	End Function

	Public Sub New(Name As FunctionName, arguments As FunctionArguments)
		Me.FunctionName = Name
		Me.FunctionArguments = arguments
	End Sub

	Public ReadOnly Property Arguments As IEnumerable(Of ArgumentItem)
		Get
			Return Me.FunctionArguments.ArgList.Items
		End Get
	End Property
	Friend Overrides Function Code(config As Config) As SqlString
		Dim funcionDeAgregado = Me.IsAggregate

		' Column filters come only from a direct ExpressionUnary parent. With any other parent,
		' filtros stays Nothing and the CASE rewrite below is skipped.
		Dim filtros = TryCast(Me.Padre, ExpressionUnary)?.FiltrosColumnaCase.ToList
		If config.DevelopExpression AndAlso funcionDeAgregado Then
			Return Me.DevelopCode(config)
		End If

		If config.IsSql AndAlso Me.Arguments.Count = 1 AndAlso funcionDeAgregado Then
			' A Nothing or zero count counts as False here.
			If filtros?.Count Then
				Dim valor = Me.Arguments.Single.Code(config).SQL
				Dim filter = filtros.SelectMany(Function(f) f.SqlsWhere(config)).JoinAND
				' For example, SUM(x) under filters f1 and f2 becomes SUM(CASE WHEN f1 AND f2 THEN
				' x END), so rows that fail the filters contribute NULL.
				Return String.Format("{0}(CASE WHEN {1} THEN {2} END)", Me.FunctionName.Code(config), filter, valor)
			End If
		End If

		Return Me.FunctionName.FunctionCode(Me, config)
	End Function

	''' <summary>
	''' Replaces the aggregate call with a bracketed alias. The alias is recorded in Config.Bag
	''' together with the call code and any WHERE filters from the nearest Expression ancestor.
	''' </summary>
	Private Function DevelopCode(Config As Config) As String
		Dim codigo = String.Format("{0}({1})", Me.FunctionName.Code(Config), Me.FunctionArguments.Code(Config))

		Dim codigo2 = codigo
		Dim wheres = Me.AscendienteTipo(Of Expression)().FiltrosWhere


		If Not wheres.IsNullOrEmpty Then codigo2 = String.Format("{0} WHERE ({1})", codigo2, wheres.Select(Function(f) (New With {f, .sql = CStr(f.Code(Config))})).Select(Function(v) v.sql).JoinAND)


		' The alias joins up to 50 cleaned characters of the plain call text with the first four
		' characters of the MD5 of the filtered code, so the hash part separates the same call
		' under different filters. AddIfNotExists keeps the first entry when an alias repeats.
		Dim [alias] As String = String.Format("agr {0}__{1}", codigo.RemoveChars("()[]._").RemoveNotNormalChars.EnUnaLinea.Left(50), codigo2.MD5.Left(4))

		Config.Bag.AddIfNotExists([alias], codigo2)
		Return [alias].Encorcheta
	End Function

	Public Overrides Function IsResultAggregable() As Boolean
		' A division result is never aggregable, whatever the base rule says.
		If TypeOf Me.FunctionName Is DivideFunctionName Then Return False
		Return MyBase.IsResultAggregable()
	End Function

	Public Overrides ReadOnly Property IsAggregate As Boolean
		Get
			Return TypeOf Me.FunctionName Is AggregationFunctionName
		End Get
	End Property

	Friend ReadOnly Property OrderByArgument As OrderByList
		Get
			Return Me.ActualOverClause?.OrderBy
		End Get
	End Property

	Friend ReadOnly Property PartitionArgument As PartitionBy
		Get
			Return Me.ActualOverClause?.Partition
		End Get
	End Property

	Friend Overrides ReadOnly Property WindowArgument As WindowArgument
		Get
			' Only an argument that really holds a window is returned. Otherwise the result is
			' Nothing, and ActualOverClause then has no fallback clause.
			If Me.FunctionArguments.WindowArgument.HasWindow Then
				Return Me.FunctionArguments.WindowArgument
			End If
			Return Nothing
		End Get
	End Property

	Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
		Return Me.FunctionArguments.Expressions
	End Function

	''' <summary>
	''' Folds evaluated values for SUM, MIN, MAX and AVG, dropping Nothing and DBNull first. No
	''' values left gives DBNull, and one value left is returned as is, so unsupported names throw
	''' only when two or more values remain. COUNT counts all values, nulls included. Example AVG
	''' over 2, Nothing, 4: 2 + 4 = 6, divided by 2 gives 3.
	''' </summary>
	Private Function Apply(valores As IEnumerable(Of Object)) As Object
		Dim funcName = Me.FunctionName.FullName.ToUpperInvariant
		Dim r = valores.Where(Function(v) v IsNot Nothing And v IsNot DBNull.Value).Select(Function(v) v).ToList
		If funcName = "COUNT" Then Return valores.Count
		If r.Count = 0 Then
			Return DBNull.Value
		ElseIf r.Count = 1 Then
			Return r.First
		Else
			Dim v1 = r.First
			For Each r1 In r.Skip(1)
				Select Case funcName
					Case "SUM" : v1 = Maths.Addition(v1, r1)
					Case "MIN" : v1 = Maths.Min(v1, r1)
					Case "MAX" : v1 = Maths.Max(v1, r1)
					Case "AVG" : v1 = Maths.Addition(v1, r1)
					Case Else
						Throw New NotImplementedException
				End Select
			Next
			If funcName = "AVG" Then v1 = Maths.Divide(v1, r.Count)
			Return v1
		End If
	End Function


	Public Shared Function Create(identifier As FunctionName, args As FunctionArguments, over As OverWindowClause) As Value
		' Concat calls get their own subclass and receive no OVER clause.
		If identifier.Is("Concat") Then Return New ConcatFunctionValue(identifier, args)

		Return New FunctionValue(identifier, args, over)
	End Function

	Friend Overrides Function Evaluate(config As Config) As Object
		Dim exprs = Me.FunctionArguments.ArgList.Expressions
		If TypeOf Me.FunctionName Is CronoFunctionName Then
			Return DirectCast(Me.FunctionName, CronoFunctionName).Evaluate(exprs, config)
		ElseIf config.DataTable IsNot Nothing AndAlso AggregationFunctionName.MainAggregateFuncions.Contains(Me.FunctionName.FullName.ToUpperInvariant) And exprs.Count = 1 Then
			Dim expresion = exprs.Single
			Dim valores = config.DataTable.Rows.Cast(Of Object).Select(Function(dr) CType(dr, DataRow)).Select(Function(dr) expresion.Evaluate(dr.ToExpressionDictionary)).ToList

			Return Me.Apply(valores)
		End If
		' Any other call is run as a query.
		Return Me.ExecuteQuerty(config)
	End Function

	Public Overrides ReadOnly Property SqlVariables As IEnumerable(Of String)
		Get
			If TypeOf Me.FunctionName Is CronoFunctionName Then
				Return Me.FunctionName.Cast(Of CronoFunctionName).FunctionSqlVariables(Me)
			End If

			Return MyBase.SqlVariables
		End Get
	End Property

	Public ReadOnly Property ActualOverClause As OverWindowClause
		Get
			' An explicit OVER clause wins; otherwise the clause carried by the window argument is
			' used, if there is one.
			Return Me.OverClause.IfIsNull(Me.WindowArgument?.OverClause)
		End Get
	End Property

	''' <summary>
	''' An aggregate with no OVER clause still acts as a window function inside QUALIFY, in a select
	''' flagged IsSuperSelectWhere, in a calculated column source, or when its name matches one of
	''' the implicit-over functions.
	''' </summary>
	Public ReadOnly Property IsImplicitOverFunction As Boolean
		Get
			If Not TypeOf Me.FunctionName Is AggregationFunctionName Then Return False
			If Me.ActualOverClause IsNot Nothing Then Return False
			If Me.AscendienteTipo(Of QualifyClause)() IsNot Nothing Then Return True
			If Me.SelectStm?.IsSuperSelectWhere Then Return True
			If ColumnSource?.IsCalculated Then Return True
			Return AggregationFunctionName.ImplicitOverFunctions.Any(Function(f) f.EsEquivalente(Me.FunctionName.Name))
		End Get
	End Property

	Public ReadOnly Property IsOverFunction As Boolean
		Get
			Dim actual = Me.ActualOverClause
			If Me.IsImplicitOverFunction Then Return True
			If actual Is Nothing Then Return False
			If Me.OverClause IsNot Nothing Then Return True
			' When the only clause comes from the window argument, FIRST_VALUE and LAST_VALUE are
			' not treated as window functions. An explicit OVER clause or an implicit case still
			' makes them window functions.
			If Me.FunctionName.Name.ToUpper.IsIn({"LAST_VALUE", "FIRST_VALUE"}) Then Return False
			Return True
		End Get
	End Property
End Class
