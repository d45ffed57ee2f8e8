Imports System.Globalization
Imports System.Windows.Data

Namespace Paneles

    ''' <summary>
    ''' Converters of enum values the XAML takes through x:Static.
    ''' </summary>
    Public Module ExtensionesDeEnum

        ''' <summary>
        ''' Visible when the value is the enum value given as the parameter (by value or by name, so a code stored as a
        ''' number or text matches the enum member), else Collapsed.
        ''' </summary>
        Public ReadOnly Property EqualsValueToVisibilityConverter As IValueConverter = New EqualsValueToVisibility

        Private Class EqualsValueToVisibility
            Implements IValueConverter
            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
                Return If(SameValue(value, parameter), Visibility.Visible, Visibility.Collapsed)
            End Function
            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
                Return Binding.DoNothing
            End Function
            Private Shared Function SameValue(value As Object, parameter As Object) As Boolean
                If Object.Equals(value, parameter) Then Return True
                If value Is Nothing OrElse parameter Is Nothing Then Return False
                If TypeOf parameter Is [Enum] Then
                    If TypeOf value Is String Then Return String.Equals(value, parameter.ToString, StringComparison.OrdinalIgnoreCase)
                    If Microsoft.VisualBasic.Information.IsNumeric(value) Then Return System.Convert.ToInt64(value) = System.Convert.ToInt64(parameter)
                End If
                Return value.ToString = parameter.ToString
            End Function
        End Class

    End Module

End Namespace
