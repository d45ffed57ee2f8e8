' Turns a bound value into True when its text equals the converter parameter, ignoring case, and
' never writes anything back to the source.
Imports System.Globalization
Imports System.Windows.Data

Namespace View

    ''' <summary>
    ''' True when the site type is the one named by the parameter (ConverterParameter='LocalSite').
    ''' </summary>
    Public Class IsSiteTypeConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' A Nothing value gives False. The value is compared through ToString, so an enum
            ' member LocalSite matches the parameter "localsite".
            Return value IsNot Nothing AndAlso String.Equals(value.ToString, CStr(parameter), StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' DoNothing leaves the source unchanged, so a two-way binding behaves as one-way.
            Return Binding.DoNothing
        End Function

    End Class

End Namespace
