''' <summary>
''' Release record returned by the audit service. SquirrelLine joins hash, file name and length with
''' spaces; for example, Hash "H", FileName "a.nupkg" and Length 10 give "H a.nupkg 10", and a
''' Nothing Length leaves a trailing space.
''' </summary>
Public Class AuditReleaseVersion

    Public Property IdRelease As Integer?
    Public Property ReleaseName As String
    Public Property Version As String
    Public Property MajorVersion As Integer?
    Public Property MinorVersion As Integer?
    Public Property [Date] As Date?
    Public Property StartDate As Date?
    Public Property ExpirationDate As Date?
    Public Property ReleaseMode As String
    Public Property SetupUri As String
    Public Property UpdateLocation As String
    Public Property Hash As String
    Public Property FileName As String
    Public Property Length As Integer?

    Public Function SquirrelLine() As String
        Return $"{Hash} {FileName} {Length}"
    End Function

End Class
