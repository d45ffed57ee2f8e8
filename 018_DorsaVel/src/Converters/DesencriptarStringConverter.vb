' Binding converter that decrypts a string for display and encrypts it when written back.
Imports Sydadex.Sql
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters
Public Class DesencriptarStringConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' A failed cast or decryption returns the input unchanged instead of breaking the binding.
        Try
            Return CStr(value).Decrypt()
        Catch ex As Exception
            Return value
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Return CStr(value).Encrypt()
        Catch ex As Exception
            Return value
        End Try
    End Function
End Class
End Namespace
