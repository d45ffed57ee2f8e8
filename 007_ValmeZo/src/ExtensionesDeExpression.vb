' Works out the type, display format and value of expressions against an EngineContext. The
' context supplies the variable stack, the expression dictionary and the connection used to run
' any queries found inside an expression. Evaluation first reduces an expression with a dictionary
' of values: the engine's dictionary, or the fields of a DataRow. It then converts the raw result
' to the requested type. Variable names resolve through the engine's ExpressionStack, and DataType
' and DefaultStringFormat recurse into the bound expression. Column types read from catalogs are
' cached in DiccionarioDeTipos, which is shared across threads.
Imports ValmeZo.Language
Imports System.Collections.Concurrent
Imports System.Data.Common
Public Module ExtensionesDeExpression

    ''' <summary>
    ''' Maps the default list-values query text to the type of the first column that the catalog
    ''' returns for it. Each catalog query is then run at most once per text.
    ''' </summary>
    Friend ReadOnly DiccionarioDeTipos As New ConcurrentDictionary(Of String, Type)

    <Runtime.CompilerServices.Extension>
    Public Function DataType(exp As IExpression, engine As EngineContext) As Type
        Dim cur = exp
        If cur Is Nothing Then Return GetType(Object)

        ' Types are resolved in a fixed order. A predicate takes its left operand's type, so "x >
        ' 5" has x's type. Then come the business item, a constant's runtime type, a bound
        ' variable, and finally the catalog. Anything else gives Object.
        If cur.IsPredicate AndAlso cur.LeftOperand IsNot Nothing Then Return cur.LeftOperand.DataType(engine)

        If cur.BusinessItem IsNot Nothing Then Return cur.BusinessItem.Cast(Of ICommonBusinessItem).GetDataType

        If cur.IsConstant Then Return cur.ConstantValue.GetType

        If cur.IsVariableName(engine) Then Return cur.VariableExpression(engine).DataType(engine)

        If cur.Catalog Is Nothing Then Return GetType(Object)

        ' Any failure while reading the catalog's column type gives Object instead of throwing.
        Try
            Dim cus = ConsultaPredeterminadaParaListaValores(cur)
            Return DiccionarioDeTipos.GetOrAdd(cus, Function()
                                                        Dim dt = cur.Catalog.Cast(Of ICommonCatalog).GetEmptyTable(cus)
                                                        DiccionarioDeTipos(cus) = dt.Columns(0).DataType
                                                        Return dt.Columns(0).DataType
                                                    End Function)
        Catch ex As Exception
            Return GetType(Object)
        End Try
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ConsultaPredeterminadaParaListaValores(exp As IExpression) As String
        ' The result is "SELECT <RenreVo> FROM DATABASE <catalog name via EncorchetaSiToca> ORDER
        ' BY 1". This text is also the cache key in DataType.
        Return $"SELECT {exp.RenreVo} FROM DATABASE {exp.Catalog.Name.EncorchetaSiToca} ORDER BY 1"
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function DisplayFormat(exp As SydadexExpression, engine As EngineContext) As String
        If exp.BusinessItem IsNot Nothing Then Return exp.BusinessItem.DisplayFormat(engine)
        Return exp.DefaultStringFormat(engine)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function DefaultStringFormat(exp As IExpression, engine As EngineContext) As String
        If exp.IsBusinessItem Then
            Return exp.BusinessItem.Cast(Of ICommonBusinessItem).DisplayFormat(engine)
        End If

        If exp.IsVariableName(engine) Then
            Return exp.VariableExpression(engine).DefaultStringFormat(engine)
        End If

        ' With no business item or variable, the format comes from the resolved data type.
        Return exp.DataType(engine).DefaultStringFormat
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TryEvaluate(Of T)(expr As IExpression, engine As EngineContext) As T
        Try
            ' Any exception gives the default of T: Nothing for reference types, zero for numbers.
            Return expr.Evaluate(Of T)(engine)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()> Public Function Evaluate(Of T)(expr As IExpression, engine As EngineContext) As T
        If expr Is Nothing Then Return Nothing
        Dim res = expr.Evaluate(engine)
        ' The untyped result is converted with CreateFrom, so for example a numeric result can be
        ' requested as String.
        Return CType(GetType(T).CreateFrom(res), T)
    End Function

    <System.Runtime.CompilerServices.Extension()> Public Function Evaluate(expr As IExpression, engine As EngineContext) As Object
        Dim cn = engine?.Connection

        ' Queries met during evaluation run on the engine's connection. With a null engine, both
        ' the dictionary and the connection are Nothing.
        Return expr.Evaluate(engine?.ExpressionDictionary, Function(query As IQueryStatement) cn.ExecuteQuery(query, engine))
    End Function

    <Runtime.CompilerServices.Extension()> Public Function Evaluate(Of T)(expr As IExpression(Of T), engine As EngineContext) As T
        Dim result As T

        ' A DataTable request needs a query. It is tried directly, then after simplifying, and
        ' last by parsing a string value as a query.
        If GetType(T) Is GetType(DataTable) Then
            Dim expression = CType(expr, IExpressionOfValue).Expression
            Dim query = expression.Query
            If query Is Nothing Then
                expression = expression.Simplify(engine)
                query = expression.Query
                If query Is Nothing Then
                    Dim value = expression.Evaluate(engine)
                    ' A string that cannot be turned into a query leaves query as Nothing instead
                    ' of throwing.
                    If TypeOf value Is String Then query = [Try](Function() GetType(IQueryStatement).CreateFrom(value), Nothing)
                End If
            End If

            result = engine.Connection.ExecuteQuery(query?.ToQueryStatement, engine).Cast(Of T)
        Else
            ' Any other T goes to the untyped evaluation with conversion.
            result = expr.Cast(Of IExpression).Evaluate(Of T)(engine)
        End If

        Return result
    End Function

    <Runtime.CompilerServices.Extension()> Public Function EvaluateList(Of T)(expr As IExpression, dt As DataTable, engine As EngineContext) As List(Of T)
        ' Gives one result per row, in the table's row order.
        Return (From row In dt.DataRows
                Select expr.Evaluate(Of T)(row, engine)).ToList
    End Function

    <Runtime.CompilerServices.Extension> Public Function Evaluate(Of T)(expr As IExpression, row As DataRow, jobEngine As EngineContext) As T
        If expr Is Nothing Then Return Nothing

        Dim value As Object
        If row Is Nothing Then
            value = expr.Evaluate(Of T)(jobEngine)
        Else
            ' The row's fields become the values used to simplify the expression before it is
            ' evaluated with the engine.
            Dim d As ExpressionDictionary = row.ToExpressionDictionary
            Try
                value = expr.Simplify(d).Evaluate(Of T)(jobEngine)
            Catch ex As Exception
                Throw
            End Try
        End If

        ' A database null becomes the default value of T.
        If value Is DBNull.Value Then
            Return GetType(T).DefaultValue
        End If

        Return value
    End Function

    <Runtime.CompilerServices.Extension()> Public Function IsVariableName(exp As IExpression, engine As EngineContext) As Boolean
        Return VariableExpression(exp, engine) IsNot Nothing
    End Function

    <Runtime.CompilerServices.Extension()> Public Function VariableExpression(exp As IExpression, engine As EngineContext) As IExpression
        Dim stack = engine?.ExpressionStack

        If stack Is Nothing Then
            Return Nothing
        End If

        ' The name is first looked up without its leading "@" signs, and then as written. For
        ' "@total", the key "total" wins over "@total". Values that are not expressions are
        ' wrapped with CronoConvert.CreateExpression.
        If exp.IsVariableName AndAlso stack.ContainsKey(exp.VariableName.TrimStart("@")) Then
            Dim res = stack.GetIfExists(exp.VariableName.TrimStart("@"))

            If TypeOf res Is IExpression Then
                Return res
            Else
                Return CronoConvert.CreateExpression(res)
            End If
        End If

        If exp.IsVariableName AndAlso stack.ContainsKey(exp.VariableName) Then
            Dim res = stack.GetIfExists(exp.VariableName)

            If TypeOf res Is IExpression Then
                Return res
            Else
                Return CronoConvert.CreateExpression(res)
            End If
        End If

        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()> Public Function Simplify(exp As IExpression, engine As EngineContext) As IExpression
        ' With no engine, the expression is returned as it is, unsimplified.
        If engine Is Nothing Or exp Is Nothing Then Return exp

        Return exp?.Simplify(engine.ExpressionDictionary)
    End Function

    <Runtime.CompilerServices.Extension> Public Function IsMeasure(exp As IExpression, Optional engine As EngineContext = Nothing) As Boolean
        If exp Is Nothing Then Return False

        ' The expression is simplified with the engine's values before the measure test, so a
        ' variable bound to a measure counts as one.
        Return exp.Simplify(engine).IsMeasureExpression
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Combine(dictionaries As IEnumerable(Of ExpressionDictionary)) As ExpressionDictionary
        ' Keys are added in order and never overwritten, so the first dictionary wins. For
        ' example, {a:1} and {a:2, b:3} give {a:1, b:3}.
        Dim result As New ExpressionDictionary
        For Each d In dictionaries
            For Each key In d.Keys
                If Not result.ContainsKey(key) Then
                    result.Add(key, d(key))
                End If
            Next
        Next
        Return result
    End Function

    <Runtime.CompilerServices.Extension> Public Function IsStringEmpty(expr As IExpression) As Boolean
        Return expr.Evaluate.Equals(String.Empty)
    End Function

    <Runtime.CompilerServices.Extension> Public Function IsDbNull(expr As IExpression) As Boolean
        Return expr.Evaluate.Equals(DBNull.Value)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToFriendlyString(exp As IExpression) As String
        ' A query is shown only as a placeholder. Other expressions are passed through EnUnaLinea.
        If TypeOf exp Is Query Then Return "[QUERY](...)"
        Return exp.ToString.EnUnaLinea
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsUsingSqlVariables(exp As IExpression) As Boolean
        Return exp.SqlVariables.Count > 0
    End Function

    <Runtime.CompilerServices.Extension()> Public Function ExtractVariableName(exp As IExpression) As String
        ' TrimStart removes every leading "@", so "@@x" gives "x". A name that is not a variable
        ' gives Nothing.
        If exp.IsVariableName Then Return exp.VariableName.TrimStart("@")
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()> Public Function TryEvaluate(expr As IExpression, Optional dic As ExpressionDictionary = Nothing) As Object
        ' Any failure during evaluation gives Nothing.
        Return [Try](Function() expr.Evaluate(dic), Nothing)
    End Function

    <Runtime.CompilerServices.Extension()> Public Function EvaluatePredicate(predicate As IExpression, values As ExpressionDictionary) As Boolean
        ' A missing predicate counts as true, so leaving out a filter lets every value through.
        If predicate Is Nothing Then Return True
        Return predicate?.Evaluate(values)
    End Function

End Module
