Imports System.Globalization
Imports System.Windows.Data

Namespace Converters

    ''' <summary>
    ''' Converters the XAML takes through x:Static (Converter.IsEqualsToVisibility, Converter.Not).
    ''' </summary>
    Public Module Converter

        ''' <summary>
        ''' Visible when the value equals the converter parameter (e.g. the selected view and the view of a tab), else Collapsed.
        ''' </summary>
        Public ReadOnly Property IsEqualsToVisibility As IValueConverter = New EqualsToVisibilityConverter

        ''' <summary>
        ''' The negation of a Boolean, both ways.
        ''' </summary>
        Public ReadOnly Property [Not] As IValueConverter = New NotConverter

        Private Class EqualsToVisibilityConverter
            Implements IValueConverter
            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
                Return If(Object.Equals(value, parameter), Visibility.Visible, Visibility.Collapsed)
            End Function
            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
                Return Binding.DoNothing
            End Function
        End Class

        Private Class NotConverter
            Implements IValueConverter
            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
                Return Not CBool(If(value, False))
            End Function
            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
                Return Not CBool(If(value, False))
            End Function
        End Class

    End Module

End Namespace
