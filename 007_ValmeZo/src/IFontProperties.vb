' Font settings for text: name, size, colour, bold, italic, capitals, underline and strikeout
' styles, and subscript or superscript. FontSize is nullable, and underline and strikeout declare
' None as their defaults.
Imports Sydadex.Sql

<SDL("FONT PROPERTIES", SerializationModes.IgnoreSecrets)>
<DontSerializeEmpty>
<DontSerializeDefaultProperties>
Public Interface IFontProperties

    Property AllCapitals As Boolean
    Property IsBold As Boolean
    Property IsItalic As Boolean
    Property ForegroundColor As NamedColor
    Property FontName As String
    Property FontSize As Double?
    <DefaultValue(UnderlineTypes.None)>
    Property UnderlineType As UnderlineTypes
    Property UnderlineColor As NamedColor
    <DefaultValue(StrikeoutTypes.None)>
    Property StrikeoutType As StrikeoutTypes
    Property Subscript As Boolean
    Property Superscript As Boolean

End Interface
