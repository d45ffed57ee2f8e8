' Plain data for a calendar event: the start is required, while end and duration may be absent. It
' holds no logic or validation.
Imports DralaZa
Namespace Global.Sydadex.API

Public Class [Event]

    Public Property Calendar As String
    Public Property Id As String
    Public Property Name As String
    Public Property TimeZone As String
    Public Property StartDate As DateTimeOffset
    Public Property EndDate As DateTimeOffset?
    Public Property Duration As Decimal?
    Public Property Status As String
    Public Property IssueUrl As String
    Public Property Content As String
    Public Property ContentType As String

End Class

End Namespace
