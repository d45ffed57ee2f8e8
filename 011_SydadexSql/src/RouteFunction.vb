''' <summary>
''' File function that returns the RouteString of the file named by its one argument.
''' </summary>
<System.ComponentModel.Description("Crono$Route")>
Class RouteFunction
    Inherits FileCustomFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function EvaluateFile(File As IO.FileInfo) As String
        Return File.RouteString
    End Function

End Class
