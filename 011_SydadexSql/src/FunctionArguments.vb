''' <summary>
''' Holds a call's parsed argument list, an optional restriction word and a window argument, and
''' renders them as the text between the call's parentheses. Code looks up the enclosing
''' FunctionValue for the function's name, because that name decides whether SQL output keeps only
''' the first argument.
''' </summary>
Friend Class FunctionArguments
    Inherits ScriptNode

    Friend ReadOnly Restriction As String
    Friend ReadOnly ArgList As ArgumentList
    Friend ReadOnly WindowArgument As WindowArgument

    Public Sub New()
        Me.New(New ArgumentList)
    End Sub

    Public Sub New(arguments As ArgumentList)
        Me.New(String.Empty, arguments, New WindowArgument(Nothing, Nothing))
    End Sub

    Public Sub New(ByVal Rest As String, ByVal List As ArgumentList, windowArgument As WindowArgument)
        Restriction = Rest
        ArgList = List
        Me.WindowArgument = windowArgument
    End Sub

    Friend Overrides Function Code(Config As Config) As SqlString
        Dim ParamString As SqlString
        Dim functionName = AscendienteTipo(Of FunctionValue)?.FunctionName?.Name.ToUpperInvariant
        Dim ParamsList = ArgList.Items.Select(Function(i) i.Code(Config))

        If Config.IsSql And AggregationFunctionName.MainAggregateFuncions.Contains(functionName) Then
            ' las funciones de agregado solo tienen un argumento en sql, percentile tiene más pero solo lleva uno el sql generado.
            ParamsList = ParamsList.Take(1)
        End If

        Dim args = ParamsList.Select(Function(i) CStr(i)).Join(",")

        ' Window text is appended only for non-SQL output, and in that branch DISTINCT is never
        ' written; otherwise two arguments give "a,b", or "DISTINCT a,b" with the DISTINCT
        ' restriction.
        If WindowArgument.HasWindow AndAlso Not Config.IsSql Then
            ParamString = $"{args} {WindowArgument.Code(Config)}".TrimAllWhitespace
        Else
            ParamString = $"{If(IsDistinct, "DISTINCT ", "")}{args}"
        End If

        Return ParamString
    End Function

    Public Function ArgumentsCount() As Integer
        Return ArgList.Count
    End Function

    Public Function Expressions() As IEnumerable(Of Expression)
        Return ArgList.Expressions
    End Function

    Public Function IsDistinct() As Boolean
        ' The shorter constructors pass String.Empty, so only the full constructor can make this
        ' true; the comparison ignores case.
        Return Restriction.ToUpperInvariant = "DISTINCT"
    End Function

End Class
