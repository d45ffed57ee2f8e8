''' <summary>
''' Converts its one evaluated argument to text and returns its NiceUrlName form, which is then
''' emitted as a constant into generated SQL.
''' </summary>
<System.ComponentModel.Description("Crono$NiceUrlName")>
Friend Class NiceUrlNameFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(1)
        Dim value = CStr(args.ElementAt(0).Evaluate(config))
        Return value.NiceUrlName
    End Function

End Class
