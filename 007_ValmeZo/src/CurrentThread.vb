Imports System.Globalization

''' <summary>
''' Represents the system current thread.
''' </summary>
Partial Public MustInherit Class CurrentThread

    ''' <summary>
    ''' Gets the system current thread language <see cref="UICulture"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Shared ReadOnly Property SystemLanguage() As String
        Get
            ' CultureInfo.CurrentUICulture follows the calling thread's UI culture, so this value
            ' changes once CurrentUICulture is assigned.
            Return UICulture.TwoLetterISOLanguageName
        End Get
    End Property

    ''' <summary>
    ''' Gets the system current thread <see cref="CultureInfo"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Shared ReadOnly Property SystemCulture() As CultureInfo
        Get
            Return Globalization.CultureInfo.CurrentCulture
        End Get
    End Property

    ''' <summary>
    ''' Gets the system current <see cref="UICulture"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Shared ReadOnly Property UICulture() As CultureInfo
        Get
            Return Globalization.CultureInfo.CurrentUICulture()
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the thread <see cref="UICulture"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Shared Property CurrentUICulture() As CultureInfo
        Get
            Return Threading.Thread.CurrentThread.CurrentUICulture
        End Get
        Set(value As CultureInfo)
            ' Assigning Nothing falls back to SystemCulture, the formatting culture, not to a UI
            ' culture.
            Threading.Thread.CurrentThread.CurrentUICulture = If(value, SystemCulture)
        End Set
    End Property

End Class
