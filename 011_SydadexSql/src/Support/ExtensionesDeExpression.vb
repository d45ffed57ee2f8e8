Imports System.Runtime.CompilerServices

''' <summary>
''' What callers ask of any IExpression (a parsed Expression, an IExpression(Of T), an
''' ExpressionDictionary...): its own Expression, the kind of value it wraps, its value and its
''' SQL.
''' </summary>
Public Module ExtensionesDeExpression

    ''' <summary>The expression as a node of the syntax tree; a non-node expression is built from its RenreVo text.</summary>
    <Extension> Friend Function ToExpressionPropia(expr As IExpression) As Expression
        If expr Is Nothing Then Return Nothing
        If TypeOf expr Is Expression Then Return DirectCast(expr, Expression)
        If TypeOf expr Is IExpressionOfValue Then
            Dim ev = DirectCast(expr, IExpressionOfValue)
            If ev.Expression IsNot Nothing Then Return ev.Expression.ToExpressionPropia
            Return SydadexConvert.CreateExpression(ev.ObjectValue).ToExpressionPropia
        End If
        Return TryCast(ExpressionSerializer.ToExpression(expr.RenreVo), Expression)
    End Function

    Private Function Content(expr As IExpression) As br
        If expr Is Nothing OrElse Not TypeOf expr Is Expression Then Return Nothing
        Return DirectCast(expr, Expression).ExpressionUnaryContent
    End Function

    <Extension> Public Function IsNull(expr As IExpression) As Boolean
        If expr Is Nothing Then Return False
        Return TypeOf expr Is Expression AndAlso DirectCast(expr, Expression).IsNull
    End Function

    ''' <summary>A literal value other than NULL (CreateFrom settles NULL by its own rule).</summary>
    <Extension> Public Function IsConstant(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is ConstantValue AndAlso Not TypeOf Content(expr) Is NullValue
    End Function

    ''' <summary>The value of a constant expression; Nothing for any other.</summary>
    <Extension> Public Function ConstantValue(expr As IExpression) As Object
        If Not expr.IsConstant Then Return Nothing
        Return DirectCast(expr, Expression).ContentValue
    End Function

    <Extension> Public Function GetExpressionValue(expr As IExpression) As Object
        Return expr.ConstantValue
    End Function

    <Extension> Public Function IsUnary(expr As IExpression) As Boolean
        Return TypeOf expr Is ExpressionUnary
    End Function

    <Extension> Public Function IsColumnName(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is ColumnName
    End Function

    ''' <summary>The column an expression is made of (as written), or Nothing.</summary>
    <Extension> Public Function ColumnName(expr As IExpression) As String
        Return TryCast(Content(expr), ColumnName)?.FullName
    End Function

    <Extension> Public Function VariableName(expr As IExpression) As String
        Return TryCast(expr, Expression)?.VariableName
    End Function

    <Extension> Public Function IsVariableName(expr As IExpression) As Boolean
        Return expr.VariableName IsNot Nothing
    End Function

    <Extension> Public Function IsQuery(expr As IExpression) As Boolean
        Return TypeOf expr Is Expression AndAlso DirectCast(expr, Expression).IsQuery
    End Function

    <Extension> Public Function IsSelectAll(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is SelectAllValue
    End Function

    <Extension> Public Function IsSelectStm(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is SelectStm
    End Function

    <Extension> Public Function IsStatementList(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is StatementList
    End Function

    <Extension> Public Function IsRowsValue(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is RowsValue
    End Function

    <Extension> Public Function IsStringInterpolation(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is StringInterpolationValue
    End Function

    <Extension> Public Function IsVariableAssignmentList(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is VariableAssignmentList
    End Function

    <Extension> Public Function IsValueList(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is ListValue
    End Function

    <Extension> Public Function IsGenericObject(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is GenericObjectValue
    End Function

    ''' <summary>A DATA SOURCE (...) object.</summary>
    <Extension> Public Function IsDatasource(expr As IExpression) As Boolean
        Dim g = TryCast(Content(expr), GenericObjectValue)
        Return g IsNot Nothing AndAlso g.Name.EsEquivalente("DATA SOURCE")
    End Function

    <Extension> Public Function IsUri(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is UriLiteralValue
    End Function

    <Extension> Public Function IsFileLiteral(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is FileLiteralValue
    End Function

    <Extension> Public Function IsDirectoryInfo(expr As IExpression) As Boolean
        Return TypeOf Content(expr) Is DirectoryLiteralValue
    End Function

    ''' <summary>A column with a WHERE/CASE/FILTER (...) clause after it.</summary>
    <Extension> Public Function IsExpressionFiltered(expr As IExpression) As Boolean
        Return TypeOf expr Is ExpressionUnary AndAlso DirectCast(expr, ExpressionUnary).FilterClause IsNot Nothing
    End Function

    ''' <summary>The expression a filter clause applies to, without the clause.</summary>
    <Extension> Public Function ExpressionFiltered(expr As IExpression) As IExpression
        If Not expr.IsExpressionFiltered Then Return expr
        Return New ExpressionUnary(DirectCast(expr, ExpressionUnary).Content, "")
    End Function

    ''' <summary>The predicates of an expression's filter clause.</summary>
    <Extension> Public Function ExpressionFilter(expr As IExpression) As IExpression
        If Not expr.IsExpressionFiltered Then Return Nothing
        Return DirectCast(expr, ExpressionUnary).FilterClause.PredicateList
    End Function

    ''' <summary>The predicates joined by AND in the expression (the expression itself when it is not such a list).</summary>
    <Extension> Public Function PredicateList(expr As IExpression) As IEnumerable(Of IExpression)
        Dim own = expr.ToExpressionPropia
        Dim pl = TryCast(own?.ExpressionInterior, PredicateList)
        If pl IsNot Nothing AndAlso pl.UnionType = TiposUnionFiltros.AND Then Return pl.Items.SelectMany(Function(i) CType(i, IExpression).PredicateList).ToList
        If own Is Nothing Then Return New IExpression() {}
        Return {CType(own, IExpression)}
    End Function

#Region "Valor"

    <Extension> Friend Function Evaluate(expr As IExpression, config As Config) As Object
        If expr Is Nothing Then Return Nothing
        If config Is Nothing Then config = New Config
        If TypeOf expr Is IEvaluable Then Return DirectCast(expr, IEvaluable).Evaluate(config)
        Return expr.ToExpressionPropia.Evaluate(config)
    End Function

    <Extension> Public Function Evaluate(expr As IExpression) As Object
        Return expr.Evaluate(New Config)
    End Function

    <Extension> Public Function Evaluate(expr As IExpression, baseDirectory As GenericPathString) As Object
        Return expr.Evaluate(New Config With {.BaseDirectory = baseDirectory})
    End Function

    ''' <summary>The value with the variables of the dictionary (and the rows of the table for aggregates).</summary>
    <Extension> Public Function Evaluate(expr As IExpression, dictionary As ExpressionDictionary, Optional dataTable As DataTable = Nothing, Optional baseDirectory As GenericPathString = Nothing) As Object
        Return expr.Evaluate(New Config With {.Dictionary = dictionary, .DataTable = dataTable, .BaseDirectory = baseDirectory})
    End Function

    ''' <summary>The value of the expression converted to T.</summary>
    <Extension> Public Function Evaluate(Of T)(expr As IExpression) As T
        Dim value = expr.Evaluate(New Config)
        If value Is DBNull.Value OrElse value Is Undefined.Value Then value = Nothing
        Return CType(GetType(T).CreateFrom(value), T)
    End Function

#End Region

#Region "Código"

    ''' <summary>The SQL of the expression in the dialect.</summary>
    <Extension> Public Function TranspileExpression(expr As IExpression, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        Dim config As New Config With {.OutputType = CodeType.SQL, .Context = New SharedContext(dialect)}
        Return expr.ToExpressionPropia.Code(config).SQL
    End Function

    <Extension> Public Function TranspileExpression(renreVo As String, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        Return renreVo.ToExpression.TranspileExpression(dialect)
    End Function

    <Extension> Public Function ToSQL(expr As IExpression, dialect As SqlDialect) As String
        Return expr.TranspileExpression(dialect)
    End Function

    ''' <summary>The RenreVo of the expression with the GUIDs taken out of its names.</summary>
    <Extension> Public Function RenreVoWithoutGuids(expr As IExpression) As String
        Dim config As New Config With {.OutputType = CodeType.RenreVo, .TratamientoDeGuids = TratamientoDeGuidsType.Remove}
        Return expr.ToExpressionPropia.Code(config).SQL
    End Function

    ''' <summary>The expression with the variables put in place (as SQL Server code, read back).</summary>
    <Extension> Public Function ApplyVariables(expr As IExpression, vars As IEnumerable(Of ISqlVariable)) As IExpression
        Return expr.ToExpressionPropia.ApplyVariables(vars, SqlDialect.SQLServer).ToExpression
    End Function

#End Region

End Module

Friend Module ExtensionesDeAssignmentList

    ''' <summary>Sets on the instance each property the list assigns (see Assignment.Set), in their order.</summary>
    <Extension> Friend Sub [Set](list As AssignmentList, tipo As Type, instancia As Object, config As Config)
        If list Is Nothing Then Return
        For Each a In list.Items
            a.Set(tipo, instancia, config)
        Next
    End Sub

End Module
