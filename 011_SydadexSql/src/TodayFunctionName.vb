' Generates SQL Server's current date without a time part by casting getdate() to date. Any
' arguments are ignored.
Imports System.ComponentModel

<Description("Today")>
Friend Class TodayFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return "cast(getdate() as date)"
    End Function

End Class
