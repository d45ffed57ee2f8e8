' Lists the languages the interface can use. Each value carries a localized display literal, a
' flag image and, except SystemLanguage, a two-letter language code.
Imports ValmeZo.Language

Public Enum InterfaceLanguages
    ''' <summary>
    ''' SystemLanguage is the first member, so it has the value 0. Reordering members changes every
    ''' value.
    ''' </summary>
    <Sql.Description(GetType(Literals), "SystemLanguage"), Image(Images32.FlagGeneric)> SystemLanguage
    <Sql.Description("es", GetType(Literals), "Spanish"), Image(Images32.FlagSpain)> Spanish
    <Sql.Description("en", GetType(Literals), "English"), Image(Images32.FlagEngland)> English
    <Sql.Description("ca", GetType(Literals), "Catalan"), Image(Images32.FlagCatalonia)> Catalan
    <Sql.Description("pt", GetType(Literals), "Portuguese"), Image(Images32.FlagPortugal)> Portuguese
    <Sql.Description("de", GetType(Literals), "German"), Image(Images32.FlagGermany)> German
    <Sql.Description("fr", GetType(Literals), "French"), Image(Images32.FlagFrance)> French
End Enum
