' Two file functions that take a path argument through FileCustomFunction and return its
' containing folder, one as the full folder path and the other as just that folder's own name.
Imports System.ComponentModel

<Description("Crono$Directory")>
Friend Class DirectoryFunction
    Inherits FileCustomFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function EvaluateFile(File As IO.FileInfo) As String
        Return File.Directory.FullName
    End Function

End Class

<Description("Crono$DirectoryName")>
Friend Class DirectoryNameFunction
    Inherits FileCustomFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function EvaluateFile(File As IO.FileInfo) As String
        Return File.Directory.Name
    End Function


End Class
