' Lists the selectable chart color palettes, each member paired with display text through its
' Description attribute.
Imports Sydadex.Sql

Public Enum ChartPalette
    ''' <summary>
    ''' Default comes first, so it is 0, the value of any unset ChartPalette; it alone has Nothing
    ''' as description.
    ''' </summary>
    <Description(Nothing)> [Default]
    ''' <summary>
    ''' No member has an explicit value, so inserting or moving one renumbers every member after it.
    ''' </summary>
    <Description("Chameleon")> Chameleon
    <Description("DX Charts")> DXCharts
    <Description("In a Fog")> InaFog
    <Description("Nature Colors")> NatureColors
    <Description("Northern Lights")> NorthernLights
    <Description("Office")> Office
    <Description("Pastel Kit")> PastelKit
    <Description("Terracotta Pie")> TerracottaPie
    <Description("The Trees")> TheTrees
    <Description("Office 2013")> Office2013
    <Description("Blue Warm")> BlueWarm
    <Description("Blue")> Blue
    <Description("Blue II")> BlueII
    <Description("Blue Green")> BlueGreen
    <Description("Green")> Green
    <Description("Green Yellow")> GreenYellow
    <Description("Yellow")> Yellow
    <Description("Yellow Orange")> YellowOrange
    <Description("Orange")> Orange
    <Description("Orange Red")> OrangeRed
    <Description("Red Orange")> RedOrange
    <Description("Red")> Red
    <Description("Red Violet")> RedViolet
    <Description("Violet")> Violet
    <Description("Violet II")> VioletII
    <Description("Marquee")> Marquee
    <Description("Slipstream")> Slipstream
End Enum
