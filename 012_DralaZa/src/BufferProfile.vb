' Configuration of one Buffer profile, plus run-time state in Info that is kept out of
' serialization and feeds the LinkedIn check and the queue count.
Imports Crono
Imports Sydadex.Sql

<SDL("BUFFER PROFILE")>
Public Class BufferProfile

    Public Property Description As String
    Public Property Id As String
    Public Property TableNames As IEnumerable(Of String)
    <NoSerialize> Public Property Info As BufferProfileInfo
    <NoSerialize> ReadOnly Property IsLinkedIn As Boolean
        Get
            Return Info?.service IsNot Nothing AndAlso Info.service = "linkedin"
        End Get
    End Property
    Public Property QueueSize As Integer = 20
    <NoSerialize> ReadOnly Property UpdatesQueued As Integer
        Get
            ' With Info unset, the Nothing result converts to 0 queued updates.
            Return Info?.Pending
        End Get
    End Property

End Class
