' Exposes the calling thread's culture as a static property that reads and writes
' Thread.CurrentThread, so each thread keeps its own value.
Imports System.Threading

Partial Public MustInherit Class CurrentThread
    Implements Sql.IStatic

    Public Shared Property CurrentCulture As Globalization.CultureInfo
        Get
            Return Thread.CurrentThread.CurrentCulture
        End Get
        Set(value As Globalization.CultureInfo)
            Thread.CurrentThread.CurrentCulture = value
        End Set
    End Property

    Private Sub New()
    End Sub
End Class
