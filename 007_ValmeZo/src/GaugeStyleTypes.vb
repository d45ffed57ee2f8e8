' Names the visual styles a gauge can take, each labelled through the Literals entry named in its
' Description attribute.
#Region "Imports"

Imports Sydadex.Sql
Imports ValmeZo.Language

#End Region

#Region "Enums"

Public Enum GaugeStyleTypes

    ''' <summary>
    ''' Bracketed because Default is a Visual Basic keyword.
    ''' </summary>
    <Description(GetType(Literals), NameOf(Literals._Default))>
    [Default]

    <Description(GetType(Literals), NameOf(Literals.CleanWhite))>
    CleanWhite

    <Description(GetType(Literals), NameOf(Literals.Cosmic))>
    Cosmic

    ''' <summary>
    ''' Member names and their Literals keys differ here and below (Smart uses Intelligent, Eco uses
    ''' Echo, Future uses Futuristic), so renaming a member leaves its label unchanged.
    ''' </summary>
    <Description(GetType(Literals), NameOf(Literals.Intelligent))>
    Smart

    <Description(GetType(Literals), NameOf(Literals.RedClock))>
    RedClock

    <Description(GetType(Literals), NameOf(Literals.Progressive))>
    Progressive

    <Description(GetType(Literals), NameOf(Literals.Echo))>
    Eco

    <Description(GetType(Literals), NameOf(Literals.Futuristic))>
    Future

    <Description(GetType(Literals), NameOf(Literals.Classic))>
    Classic

    <Description(GetType(Literals), NameOf(Literals.IStyle))>
    IStyle

    <Description(GetType(Literals), NameOf(Literals.YellowSubmarine))>
    YellowSubmarine

    <Description(GetType(Literals), NameOf(Literals.MagicLight))>
    MagicLight

    <Description(GetType(Literals), NameOf(Literals.FlatLight))>
    FlatLight

    <Description(GetType(Literals), NameOf(Literals.FlatDark))>
    FlatDark

End Enum

#End Region
