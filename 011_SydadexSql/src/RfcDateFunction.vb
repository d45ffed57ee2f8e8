''' <summary>
''' Parses its one evaluated argument as a date and returns the RfcDate text, which is emitted as a
''' constant into generated SQL.
''' </summary>
<System.ComponentModel.Description("Crono$RfcDate")>
Friend Class RfcDateFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(1)
        Dim dt = CStr(args.ElementAt(0).Evaluate(config)).ToDate
        Return dt.RfcDate
    End Function

End Class
