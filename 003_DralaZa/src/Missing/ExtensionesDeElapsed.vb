Imports System.Runtime.CompilerServices

''' <summary>Time elapsed since a date, and the mail address of a git signature (callers: CronodoroCommit, CreateStaticWebAction).</summary>
Public Module ExtensionesDeElapsed

    ''' <summary>Whole hours from the date to now.</summary>
    <Extension> Public Function HoursElapsed(since As Date) As Integer
        Return CInt(Math.Floor(Date.Now.Subtract(since).TotalHours))
    End Function

    <Extension> Public Function MinutesElapsed(since As Date) As Double
        Return Date.Now.Subtract(since).TotalMinutes
    End Function

    <Extension> Public Function SegundosTranscurridos(since As Date) As Double
        Return Date.Now.Subtract(since).TotalSeconds
    End Function

    <Extension> Public Function MailAddress(signature As LibGit2Sharp.Signature) As Net.Mail.MailAddress
        Return New Net.Mail.MailAddress(signature.Email, signature.Name)
    End Function

End Module
