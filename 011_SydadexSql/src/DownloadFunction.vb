''' <summary>
''' Evaluates its one argument to text, converts it to a Uri and returns the downloaded string,
''' which is emitted as a constant into generated SQL.
''' </summary>
<System.ComponentModel.Description("Crono$Download")>
Friend Class DownloadFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(1)
        Dim uri = CStr(args.ElementAt(0).Evaluate(config)).ToUri
        Return uri.DownloadString(0)
    End Function

End Class
