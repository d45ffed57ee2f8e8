''' <summary>
''' Reads the file named by its one argument with ReadContentWithoutYamlFast and returns that text,
''' serialized as a constant into generated SQL.
''' </summary>
<ComponentModel.Description("Crono$ReadFile")>
Friend Class ReadFileFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(1)
        Dim File = CStr(args.ElementAt(0).Evaluate(config)).ToFileInfo(Nothing)
        Return File.ReadContentWithoutYamlFast
    End Function

End Class
