''' <summary>
''' Helpers over IFormat values test for emptiness and kind (a hyperlink basic format or an image
''' format) and apply a format's display string to an object. A null format or a null display string
''' makes ApplyFormatTo return Nothing rather than an unformatted value.
''' </summary>
Public Module ExtensionesDeFormat
    <Runtime.CompilerServices.Extension>
    Public Function IsNullOrEmpty(format As IFormat) As Boolean
        Return String.IsNullOrEmpty(format?.DisplayFormat())
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsHyperlink(format As IFormat) As Boolean
        Return TypeOf format Is BasicFormat AndAlso DirectCast(format, BasicFormat).FormatType = BasicFormatTypes.Hyperlink
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsImage(format As IFormat) As Boolean
        Return TypeOf format Is ImageFormat
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ApplyFormatTo(format As IFormat, obj As Object) As String
        If format Is Nothing Then Return Nothing

        Dim strFormat As String = format.DisplayFormat
        If strFormat Is Nothing Then Return Nothing

        Return strFormat.ApplyFormatTo(obj)
    End Function

End Module
