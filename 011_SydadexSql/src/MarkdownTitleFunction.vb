''' <summary>
''' File function that returns the MarkdownTitle of the file named by its one argument.
''' </summary>
<System.ComponentModel.Description("Crono$MarkdownTitle")>
Friend Class MarkdownTitleFunction
    Inherits FileCustomFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function EvaluateFile(File As IO.FileInfo) As String
        Return File.MarkdownTitle
    End Function

End Class
