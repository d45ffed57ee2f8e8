''' <summary>
''' Static process helpers that sleep for a TimeSpan or a whole number of seconds, and report
''' whether the user domain is one of the Windows built-in or IIS app pool account domains.
''' </summary>
Public MustInherit Class CurrentProcess
    Implements Sql.IStatic

    Public Overloads Shared Sub Sleep(ts As TimeSpan)
        Threading.Thread.Sleep(CInt(ts.TotalMilliseconds))
    End Sub

    Public Overloads Shared Sub Sleep(seconds As Integer)
        Threading.Thread.Sleep(seconds.SecondsToTimeSpan)
    End Sub

    Public Shared ReadOnly Property IsWindowsSystemAccount As Boolean
        Get
            Return Environment.UserDomainName.IsIn("IIS APPPOOL", "NT AUTHORITY")
        End Get
    End Property
End Class
