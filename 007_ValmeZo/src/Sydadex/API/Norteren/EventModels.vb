' Defines an event record with calendar, timing, status and content fields, plus an EventStatus
' enum; the event's Status is a string, not the enum, and EndDate and Duration may be unset.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
Public Class [Event]

#Region " Properties "

    Public Property Calendar As String

    Public Property Id As String

    Public Property Name As String

    Public Property TimeZone As String

    Public Property StartDate As DateTimeOffset

    Public Property EndDate As Nullable(Of DateTimeOffset)

    Public Property Duration As Nullable(Of Decimal)

    Public Property Status As String

    Public Property Content As String

    Public Property ContentType As String

#End Region

End Class

Public Enum EventStatus As Integer

#Region " Elements "

    None = 0

    Correct = 1

    [Error] = 2

    Executing = 3

#End Region

End Enum
End Namespace
