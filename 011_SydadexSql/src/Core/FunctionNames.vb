''' <summary>
''' Base of the functions of the language itself: each subclass, found by its Description,
''' writes its SQL from the SQL of its arguments and can evaluate itself.
''' </summary>
Friend MustInherit Class CronoFunctionName
    Inherits FunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    ''' <summary>
    ''' SQL of the call from the SQL of its arguments. By default the function is written as it
    ''' was called.
    ''' </summary>
    Public Overridable Function SqlCode(params As IEnumerable(Of String)) As String
        Return $"{Name}({String.Join(",", params)})"
    End Function

    ''' <summary>
    ''' RenreVo keeps the call as written; SQL is written by SqlCode.
    ''' </summary>
    ''' <summary>
    ''' SQL of the call from the call itself; by default from the SQL of its arguments.
    ''' </summary>
    Public Overridable Function SqlCode(functionValue As FunctionValue, config As Config) As SqlString
        Return SqlCode(functionValue.Arguments.Select(Function(a) a.Code(config).SQL).ToList)
    End Function

    Public Overrides Function FunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        If config.IsRenreVo Then Return MyBase.FunctionCode(functionValue, config)
        Return SqlCode(functionValue, config)
    End Function

    ''' <summary>
    ''' Value of the call in memory; Undefined when the function can't be computed here.
    ''' </summary>
    Friend Overridable Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Return Undefined.Value
    End Function

    ''' <summary>
    ''' The variables the call uses: those of its arguments.
    ''' </summary>
    Friend Overridable Function FunctionSqlVariables(functionValue As FunctionValue) As IEnumerable(Of String)
        Return functionValue.FunctionArguments.SqlVariables
    End Function

End Class

''' <summary>
''' A function of the language that takes no arguments; its Description is the word that stands
''' for it.
''' </summary>
Friend MustInherit Class ArgumentlessFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
End Class

''' <summary>
''' An aggregate or window function. Subclasses for the functions of the language write their
''' SQL in SqlFunctionCode.
''' </summary>
Friend Class AggregationFunctionName
    Inherits FunctionName

    ''' <summary>
    ''' The aggregates computed in memory by FunctionValue.
    ''' </summary>
    Public Shared ReadOnly MainAggregateFuncions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"SUM", "MIN", "MAX", "AVG", "COUNT"}

    ''' <summary>
    ''' The functions that always work over a window, so they are windowed even without OVER.
    ''' </summary>
    Public Shared ReadOnly ImplicitOverFunctions As String() = {"ROW_NUMBER", "RANK", "DENSE_RANK", "NTILE", "PERCENT_RANK", "CUME_DIST", "LAG", "LEAD", "FIRST_VALUE", "LAST_VALUE"}

    ''' <summary>
    ''' Every name the parser reads as an aggregate (upper case).
    ''' </summary>
    Public Shared ReadOnly AllAggregateFuncions As New HashSet(Of String)(
        MainAggregateFuncions.Concat({"COUNT_BIG", "STDEV", "STDEVP", "VAR", "VARP", "STRING_AGG", "GROUPING", "CHECKSUM_AGG", "APPROX_COUNT_DISTINCT"}).Concat(ImplicitOverFunctions),
        StringComparer.OrdinalIgnoreCase)

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overridable Function SqlFunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        Return MyBase.FunctionCode(functionValue, config)
    End Function

    Public Overrides Function FunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        If config.IsRenreVo Then Return MyBase.FunctionCode(functionValue, config)
        Return SqlFunctionCode(functionValue, config)
    End Function

End Class

''' <summary>
''' DIVIDE(a, b): a / b, NULL when b is 0, so a zero divisor gives no error.
''' </summary>
<Description("DIVIDE")>
Friend Class DivideFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(2)
        Return Divide(params.ElementAt(0), params.ElementAt(1))
    End Function

    Public Shared Function Divide(numerator As String, denominator As String) As String
        Return $"({numerator})/NULLIF({denominator},0)"
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim values = args.Select(Function(a) a.Evaluate(config)).ToList
        If values.Any(Function(v) v Is Undefined.Value) Then Return Undefined.Value
        If values(1) Is DBNull.Value OrElse values(1) Is Nothing OrElse CDbl(values(1)) = 0 Then Return DBNull.Value
        Return Maths.Divide(values(0), values(1))
    End Function

End Class
