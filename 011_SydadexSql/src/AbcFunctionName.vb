' Maps a single argument n of at most 26 to CHAR(64+n), so 1 gives A and 26 gives Z, and larger
' values give NULL.
Imports System

<Description("ABC")>
Friend Class AbcFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Dim param = params.Single
        Return $"CASE WHEN {param}<=26 THEN CHAR(64+{param}) END"
    End Function
End Class
