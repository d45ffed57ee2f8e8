''' <summary>
''' A node that can stand as the content of a deserialized script; base of the values (br).
''' Deserialize gives the object the node stands for (the node itself by default).
''' </summary>
Public MustInherit Class Deserializable
    Inherits ScriptNode

    Friend Overridable Function Deserialize(config As Config) As Object
        Return Me
    End Function

End Class

''' <summary>
''' Base of the expressions: operations, predicates and the unary expression that wraps a value.
''' </summary>
Friend MustInherit Class Expression
    Inherits br
    Implements IExpression

    ''' <summary>
    ''' Cache of EsIndicador for the subclasses that compute it once.
    ''' </summary>
    Protected _EsIndicador As Boolean?

    Public MustOverride Function ExpressionCode(config As Config) As String

    ''' <summary>
    ''' The expression for a value: an expression stays as it is, a value node (also a SELECT) is wrapped in a
    ''' unary expression, and a .NET constant becomes the literal node of its type (Nothing/DBNull gives NULL).
    ''' </summary>
    Friend Shared Function Create(valor As Object) As Expression
        If TypeOf valor Is Expression Then Return CType(valor, Expression)
        If TypeOf valor Is br Then Return New ExpressionUnary(CType(valor, br))
        If TypeOf valor Is UnionStatement Then Return New ExpressionUnary(CType(valor, UnionStatement).SelectStatement)
        If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return New ExpressionUnary(New NullValue)
        Select Case Type.GetTypeCode(valor.GetType)
            Case TypeCode.String, TypeCode.Char
                Return New ExpressionUnary(New StringValue(CStr(valor)))
            Case TypeCode.Boolean
                Return New ExpressionUnary(New BooleanValue(CBool(valor)))
            Case TypeCode.DateTime
                Return New ExpressionUnary(New DateValue(CDate(valor)))
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64
                Return New ExpressionUnary(New IntegerValue(CLng(valor)))
            Case TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return New ExpressionUnary(New FloatValue(CDbl(valor)))
        End Select
        If TypeOf valor Is IExpression Then Return CType(CType(valor, IExpression).RenreVo.ToExpression(Nothing), Expression)
        Throw New ArgumentException($"No expression stands for a value of type {valor.GetType.Name}.", NameOf(valor))
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return ExpressionCode(config)
    End Function

    Public Function RenreVo() As String Implements IExpression.RenreVo
        Return CodeRenreVo()
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return Nodes.OfType(Of Expression).ToList
    End Function

    ''' <summary>
    ''' The expression a wrapper stands for; itself for any other expression.
    ''' </summary>
    Public Overridable ReadOnly Property ExpressionInterior As Expression
        Get
            Return Me
        End Get
    End Property

    Public Overridable ReadOnly Property ContentValue As Object
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property UnaryExpressionInterior As ExpressionUnary
        Get
            Return TryCast(ExpressionInterior, ExpressionUnary)
        End Get
    End Property

    Public ReadOnly Property ExpressionUnaryContent As br
        Get
            Return UnaryExpressionInterior?.Content
        End Get
    End Property

    ''' <summary>
    ''' The unary expressions in the expression, itself included.
    ''' </summary>
    Public Function UnaryExpressionsInteriores() As IEnumerable(Of ExpressionUnary)
        Dim lista As New List(Of ExpressionUnary)
        If TypeOf Me Is ExpressionUnary Then lista.Add(CType(Me, ExpressionUnary))
        lista.AddRange(DescendientesTipo(Of ExpressionUnary))
        Return lista
    End Function

    Public Overridable Function ColumnIdentifier() As IdentifierValue
        Return Nothing
    End Function

    Public ReadOnly Property IsColumnName As Boolean
        Get
            Return TypeOf ExpressionUnaryContent Is ColumnName
        End Get
    End Property

    Public ReadOnly Property IsNullValue As Boolean
        Get
            Return TypeOf ExpressionUnaryContent Is NullValue
        End Get
    End Property

    Public ReadOnly Property IsNull As Boolean
        Get
            Return IsNullValue
        End Get
    End Property

    Public ReadOnly Property IsQuery As Boolean
        Get
            Dim c = ExpressionUnaryContent
            Return TypeOf c Is SubqueryValue OrElse TypeOf c Is SelectStm
        End Get
    End Property

    ''' <summary>
    ''' The variable the expression is made of (@name), or Nothing.
    ''' </summary>
    Public ReadOnly Property VariableName As String
        Get
            Dim id = TryCast(ExpressionUnaryContent, IdentifierValue)
            If id IsNot Nothing AndAlso id.IsVariable Then Return id.Name
            Return Nothing
        End Get
    End Property

    Friend Function EsExpressionList(config As Config) As Boolean
        Return TypeOf ExpressionUnaryContent Is ExpressionListValue
    End Function

#Region "Indicadores"

    ''' <summary>
    ''' An indicator (a measure) is an aggregate, or an expression whose non-constant parts are
    ''' all indicators.
    ''' </summary>
    Public Overridable Function EsIndicador() As Boolean
        If IsAggregate Then Return True
        Dim variables = Subexpresiones.Where(Function(e) Not e.EsConstante).ToList
        Return variables.Count > 0 AndAlso variables.All(Function(e) e.EsIndicador)
    End Function

    Public Function IsMeasure() As Boolean
        Return EsIndicador()
    End Function

    ''' <summary>
    ''' The indicators inside the expression: itself when it is one, else those of its parts.
    ''' </summary>
    Public Overridable Function IntraIndicadores() As IEnumerable(Of Expression)
        If EsIndicador() Then Return {Me}
        Return Subexpresiones.SelectMany(Function(e) e.IntraIndicadores).ToList
    End Function

    Public Function Indicadores() As IEnumerable(Of Expression)
        Return IntraIndicadores()
    End Function

    Public Function TieneIndicadores() As Boolean
        Return IntraIndicadores.Any
    End Function

    Public Function ContainsOverFunction() As Boolean
        If TypeOf ExpressionUnaryContent Is FunctionValue AndAlso CType(ExpressionUnaryContent, FunctionValue).IsOverFunction Then Return True
        Return DescendientesTipo(Of FunctionValue).Any(Function(f) f.IsOverFunction)
    End Function

    ''' <summary>
    ''' The atomic query the indicator was assigned to.
    ''' </summary>
    Friend Property AtomicQuery As AtomicQuery

#End Region

    ''' <summary>
    ''' The table columns the expression reads.
    ''' </summary>
    Public Overridable Function Campos() As IEnumerable(Of ITableColumn)
        Return Subexpresiones.SelectMany(Function(e) e.Campos).ToList
    End Function

    ''' <summary>
    ''' The tables of the fields the expression reads.
    ''' </summary>
    Public Function Tablas() As IEnumerable(Of ITable)
        Return Campos.Select(Function(c) c.Table).SkipNulls.Distinct.ToList
    End Function

    ''' <summary>
    ''' A predicate over window functions: it can only be checked after them (QUALIFY).
    ''' </summary>
    Public Function IsQualifyPredicate() As Boolean
        Return ContainsOverFunction()
    End Function

    ''' <summary>
    ''' An expression that reads calculated columns: it is evaluated over the calculated result.
    ''' </summary>
    Public Function EsCalculate() As Boolean
        Return Identificadores.Any(Function(i) If(i.Column()?.IsCalculated, False))
    End Function

#Region "Filtros de columna"

    ''' <summary>
    ''' The WHERE filters (expression WHERE (...)) of the unary expression.
    ''' </summary>
    Friend Function FiltroColumnaWhere() As IEnumerable(Of PredicateList)
        Return FiltrosDeTipo(FilterType.WhereFilter)
    End Function

    ''' <summary>
    ''' The CASE and FILTER filters of the unary expression: they become CASE WHEN inside the aggregate.
    ''' </summary>
    Friend Function FiltrosColumnaCase() As IEnumerable(Of PredicateList)
        Return FiltrosDeTipo(FilterType.CaseFilter).Concat(FiltrosDeTipo(FilterType.FilterFilter)).ToList
    End Function

    Private Function FiltrosDeTipo(tipo As FilterType) As IEnumerable(Of PredicateList)
        Dim filtro = TryCast(Me, ExpressionUnary)?.FilterClause
        If filtro Is Nothing OrElse filtro.TipoFiltro <> tipo OrElse filtro.PredicateList Is Nothing Then Return {}
        Return {filtro.PredicateList}
    End Function

    ''' <summary>
    ''' The WHERE filters of every unary expression inside the expression.
    ''' </summary>
    Friend Function FiltrosWhere() As IEnumerable(Of PredicateList)
        Return UnaryExpressionsInteriores.SelectMany(Function(u) u.FiltroColumnaWhere).ToList
    End Function

#End Region

    ''' <summary>
    ''' A filter of the dimensions (it goes in WHERE): one without measures; a filter over measures goes in
    ''' HAVING (PredicateList.SqlsWhere / SqlsHaving). IS IN always filters in WHERE.
    ''' </summary>
    Public Overridable ReadOnly Property IsDimensionalFilter As Boolean
        Get
            Return Not TieneIndicadores()
        End Get
    End Property

End Class

''' <summary>
''' Base of the values that take part in expressions (functions, literals with code).
''' </summary>
Public MustInherit Class Value
    Inherits br
End Class

''' <summary>
''' Base of the nodes that hold a list of parameters, variables or statements as a value.
''' </summary>
Public MustInherit Class bp
    Inherits br
End Class

''' <summary>
''' Item type of a list of values.
''' </summary>
Public MustInherit Class bs
    Inherits br
End Class

''' <summary>
''' Base of the names that stand for a parameter or a column of the query.
''' </summary>
Friend MustInherit Class ParameterNode
    Inherits IdentifierValue

    Sub New(name As String)
        MyBase.New(name)
    End Sub

    Friend Overridable Overloads Function Equals(other As ParameterNode) As Boolean
        Return other IsNot Nothing AndAlso String.Equals(Me.Name, other.Name, StringComparison.OrdinalIgnoreCase)
    End Function

End Class

''' <summary>
''' Base of the program node.
''' </summary>
Public MustInherit Class Instruccion
    Inherits br
End Class
