''' <summary>
''' Takes a file path and a member name, reads that header property of the file as an IExpression
''' and evaluates it with the same config, returning the result.
''' </summary>
<System.ComponentModel.Description("Crono$HeaderProperty")>
Friend Class HeaderPropertyFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(2)
        Dim File = CStr(args.ElementAt(0).Evaluate(config)).ToFileInfo(Nothing)
        Dim Member = CStr(args.ElementAt(1).Evaluate(config))
        Return File.TryReadHeaderProperty(Of IExpression)(Member).Evaluate(config)
    End Function


End Class
