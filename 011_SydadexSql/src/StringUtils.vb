' String.Format wrappers for one to four string arguments. They always pass InvariantCulture, so
' the result does not depend on the current thread's culture.
Imports System.Globalization

Public Class StringUtils

    ''' <summary>
    ''' As with String.Format, a placeholder beyond the supplied arguments, such as {1} with only
    ''' arg0, throws FormatException.
    ''' </summary>
    Public Shared Function Format(cadenaFormato As String, arg0 As String) As String
        Return String.Format(CultureInfo.InvariantCulture, cadenaFormato, arg0)
    End Function

    Public Shared Function Format(cadenaFormato As String, arg0 As String, arg1 As String) As String
        Return String.Format(CultureInfo.InvariantCulture, cadenaFormato, arg0, arg1)
    End Function

    Public Shared Function Format(cadenaFormato As String, arg0 As String, arg1 As String, arg2 As String) As String
        Return String.Format(CultureInfo.InvariantCulture, cadenaFormato, arg0, arg1, arg2)
    End Function

    Public Shared Function Format(cadenaFormato As String, arg0 As String, arg1 As String, arg2 As String, arg3 As String) As String
        Return String.Format(CultureInfo.InvariantCulture, cadenaFormato, arg0, arg1, arg2, arg3)
    End Function

End Class
