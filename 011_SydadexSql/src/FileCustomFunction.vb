' Base for functions that take one path argument: evaluation checks the argument count, converts
' the evaluated text to a FileInfo and hands it to the subclass's EvaluateFile, which only picks a
' value from the file.
Imports System.IO

Friend MustInherit Class FileCustomFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend NotOverridable Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(1)
        Dim File = CStr(args.ElementAt(0).Evaluate(config)).ToFileInfo(Nothing)
        Return EvaluateFile(File)
    End Function

    Public MustOverride Function EvaluateFile(File As FileInfo) As String

End Class
