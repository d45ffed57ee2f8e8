' Stand-in (stubs/Google): not the Google Calendar client library. The Calendar API is a signed-in cloud
' service and is not rebuilt: CalendarService lists the calendars this process holds (none unless added).
' Only the members the program calls.
Imports Google.Apis.Calendar.v3.Data

Namespace Google.Apis.Calendar.v3.Data

    Public Class EventDateTime
        Public Property [Date] As String
        Public Property DateTime As Date?
        Public Property TimeZone As String
    End Class

    Public Class [Event]
        Public Property Id As String
        Public Property Summary As String
        Public Property Description As String
        Public Property Start As EventDateTime
        Public Property [End] As EventDateTime
    End Class

    Public Class CalendarListEntry
        Public Property Id As String
        Public Property Summary As String
    End Class

    Public Class CalendarList
        Public Property Items As IList(Of CalendarListEntry)
    End Class

End Namespace

Namespace Google.Apis.Calendar.v3

    Public Class CalendarService
        Implements IDisposable

        Public ReadOnly Property CalendarList As New CalendarListResource

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class CalendarListResource
        ''' <summary>The calendars held by this process.</summary>
        Friend Shared ReadOnly Entries As New List(Of CalendarListEntry)

        Public Function List() As ListRequest
            Return New ListRequest
        End Function

        Public Class ListRequest
            Public Function Execute() As CalendarList
                SyncLock Entries
                    Return New CalendarList With {.Items = Entries.ToList}
                End SyncLock
            End Function
        End Class
    End Class

End Namespace
