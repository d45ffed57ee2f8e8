' Maps an object to an icon taken from the ImageAttribute on its class, including inherited ones,
' choosing the largest stored size that does not exceed the requested one. If none fits, it falls
' back to 16, then 24, then 32.
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters

    ''' <summary>
    ''' The icon of an object: the image its class names with the Image attribute, in the size the parameter gives
    ''' (16, 24 or 32; 16 when none).
    ''' </summary>
    Public Class ObjectToImageSourceConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return Nothing
            Dim img = value.GetType.GetCustomAttributes(GetType(ImageAttribute), True).Cast(Of ImageAttribute).FirstOrDefault
            If img Is Nothing Then Return Nothing
            ' The parameter is read with the invariant culture, so "24" becomes 24.
            Dim size = If(parameter Is Nothing, 16, System.Convert.ToInt32(parameter, CultureInfo.InvariantCulture))
            ' For example, a request for 24 when only 16 and 32 exist returns the 16 image.
            If size >= 32 AndAlso img.Image32.HasValue Then Return img.Image32.Value.ToImageSource
            If size >= 24 AndAlso img.Image24.HasValue Then Return img.Image24.Value.ToImageSource
            If img.Image16.HasValue Then Return img.Image16.Value.ToImageSource
            If img.Image24.HasValue Then Return img.Image24.Value.ToImageSource
            Return If(img.Image32.HasValue, img.Image32.Value.ToImageSource, Nothing)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' The converter is one-way: returning Binding.DoNothing leaves the source unchanged.
            Return Binding.DoNothing
        End Function

    End Class

End Namespace
