' Converts between System.Drawing colors, NamedColor and hex strings.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeColor
    <Extension> Public Function ToHex(color As Color) As String
        ' The hex form of ToArgb is left-padded to eight digits, so FromArgb(0,0,0,255) gives
        ' #000000FF.
        Return $"#{("00000000" & color.ToArgb.ToString("X")).Right(8)}"
    End Function

    <Extension> Public Function ToDrawingColor(namedColor As NamedColor) As Color
        Return Color.FromArgb(namedColor.Name.ToByteArray.ToInteger)
    End Function

    <Extension> Public Function ToNamedColor(drawingColor As Color) As NamedColor
        Return New NamedColor(drawingColor.ToHex)
    End Function
End Module
