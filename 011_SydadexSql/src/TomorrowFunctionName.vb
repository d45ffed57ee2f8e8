' Generates tomorrow's date in SQL Server. Adding 1 to a datetime adds one day, and the cast to
' date drops the time.
Imports System.ComponentModel

<Description("Tomorrow")>
Friend Class TomorrowFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return "cast(getdate()+1 as date)"
    End Function


End Class
