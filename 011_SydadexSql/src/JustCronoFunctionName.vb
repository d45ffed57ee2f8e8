''' <summary>
''' Base for functions computed during generation: SqlCode evaluates the call and serializes the
''' result as a literal.
''' </summary>
Friend MustInherit Class JustCronoFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(functionValue As FunctionValue, config As Config) As SqlString
        Return CronoConvert.CronoSerialize(functionValue.Evaluate(config))
    End Function

End Class
