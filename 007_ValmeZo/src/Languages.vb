''' <summary>
''' Languages, each paired with a description key in Language.Literals, a two-letter code and flag
''' images from both image enums. SystemLanguage is pinned to 0 and has no code and only a 32-pixel
''' generic flag. The rest count up from it, so Spanish is 1, Russian is 11 and Unknown is 12.
''' Unknown carries no attributes at all.
''' </summary>
Public Enum Languages
    ' ReSharper disable InconsistentNaming
    <Sql.Description(GetType(Language.Literals), "SystemLanguage"), UITranslationAvailable, Image(Images32.FlagGeneric)> SystemLanguage = 0

    ''' <summary>
    ''' The members from Spanish through French carry UITranslationAvailable as well as a code and
    ''' flags.
    ''' </summary>
    <Sql.Description("es", GetType(Language.Literals), "Spanish"), UITranslationAvailable, Image(Images16.FlagSpain, Images32.FlagSpain)> Spanish

    <Sql.Description("en", GetType(Language.Literals), "English"), UITranslationAvailable, Image(Images16.FlagEngland, Images32.FlagEngland)> English
    <Sql.Description("ca", GetType(Language.Literals), "Catalan"), UITranslationAvailable, Image(Images16.FlagCatalonia, Images32.FlagCatalonia)> Catalan
    <Sql.Description("pt", GetType(Language.Literals), "Portuguese"), UITranslationAvailable, Image(Images16.FlagPortugal, Images32.FlagPortugal)> Portuguese
    <Sql.Description("de", GetType(Language.Literals), "German"), UITranslationAvailable, Image(Images16.FlagGermany, Images32.FlagGermany)> German
    <Sql.Description("fr", GetType(Language.Literals), "French"), UITranslationAvailable, Image(Images16.FlagFrance, Images32.FlagFrance)> French

    ''' <summary>
    ''' The members from Basque through Russian have codes and flag images but no
    ''' UITranslationAvailable marker, so they sit apart from the group above it.
    ''' </summary>
    <Sql.Description("eu", GetType(Language.Literals), "Basque"), Image(Images16.FlagBasque, Images32.FlagBasque)> Basque
    <Sql.Description("ar", GetType(Language.Literals), "Arab"), Image(Images16.FlagArab, Images32.FlagArab)> [Arab]
    <Sql.Description("it", GetType(Language.Literals), "Italian"), Image(Images16.FlagItaly, Images32.FlagItaly)> Italian
    <Sql.Description("no", GetType(Language.Literals), "Norse"), Image(Images16.FlagNorway, Images32.FlagNorway)> Norse
    <Sql.Description("ru", GetType(Language.Literals), "Russian"), Image(Images16.FlagRussia, Images32.FlagRussia)> Russian

    ''' <summary>No language chosen (a catalog without preference).</summary>
    Unknown
    ' ReSharper restore InconsistentNaming
End Enum
