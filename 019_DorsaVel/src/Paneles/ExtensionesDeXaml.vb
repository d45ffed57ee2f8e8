' Exposes one shared converter, read by the XAML through x:Static, that maps a Boolean to
' Visibility the inverse way, so an element shows only while the bound value is False.
Imports System.Globalization
Imports System.Windows.Data

Namespace Paneles

    ''' <summary>
    ''' Converters the XAML takes through x:Static.
    ''' </summary>
    Public Module ExtensionesDeXaml

        ''' <summary>
        ''' Visible when the value is False, else Collapsed.
        ''' </summary>
        Public ReadOnly Property FalseToVisibleConverter As IValueConverter = New FalseToVisible

        Private Class FalseToVisible
            Implements IValueConverter
            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
                ' A Nothing value is taken as False and so gives Visible; any other value goes
                ' through CBool first.
                Return If(CBool(If(value, False)), Visibility.Collapsed, Visibility.Visible)
            End Function
            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
                Return Binding.DoNothing
            End Function
        End Class

    End Module

End Namespace
