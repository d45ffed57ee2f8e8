Imports System.Threading

Public MustInherit Class CurrentThread
    Implements Sql.IStatic

    ''' <summary>
    ''' Captured once, from whichever thread first touches this class. Later culture changes
    ''' leave it untouched.
    ''' </summary>
    Public Shared ReadOnly Property SystemCulture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture

    ''' <summary>
    ''' Affects only the calling thread. Other and new threads keep their own culture.
    ''' </summary>
    Public Shared Property CurrentUICulture As Globalization.CultureInfo
        Get
            Return Thread.CurrentThread.CurrentUICulture
        End Get
        Set(value As Globalization.CultureInfo)
            Thread.CurrentThread.CurrentUICulture = value
        End Set
    End Property

    ''' <summary>
    ''' Like CurrentUICulture, this changes only the calling thread.
    ''' </summary>
    Public Shared Property CurrentCulture As Globalization.CultureInfo
        Get
            Return Thread.CurrentThread.CurrentCulture
        End Get
        Set(value As Globalization.CultureInfo)
            Thread.CurrentThread.CurrentCulture = value
        End Set
    End Property

    ''' <summary>
    ''' Prevents instances; the class only exposes shared members.
    ''' </summary>
    Private Sub New()
    End Sub
End Class
