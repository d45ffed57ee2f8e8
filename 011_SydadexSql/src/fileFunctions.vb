' Two file functions over the path argument handled by FileCustomFunction: one returns the file
' name with its extension, the other the name without it through NameWithoutExtension.
Imports System.ComponentModel

<Description("Crono$FileName")>
Friend Class FileNameFunction
    Inherits FileCustomFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function EvaluateFile(File As IO.FileInfo) As String
        Return File.Name
    End Function

End Class

<Description("Crono$FileNameWithoutExtension")>
Friend Class FileNameNameWithoutExtensionFunction
    Inherits FileCustomFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function EvaluateFile(File As IO.FileInfo) As String
        Return File.NameWithoutExtension
    End Function

End Class
