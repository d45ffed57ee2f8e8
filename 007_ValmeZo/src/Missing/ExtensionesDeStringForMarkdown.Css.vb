Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeStringForMarkdpwn

    ''' <summary>
    ''' Appends "name: value;" to an inline CSS style; an empty value adds nothing.
    ''' </summary>
    <Extension()>
    Public Function AddCssStyle(style As String, name As String, value As String) As String
        If String.IsNullOrWhiteSpace(value) Then Return style
        Dim result = If(style, "").Trim
        If result.Length > 0 AndAlso Not result.EndsWith(";") Then result &= ";"
        If result.Length > 0 Then result &= " "
        Return $"{result}{name}: {value};"
    End Function

End Module
