Imports Sydadex.Sql

''' <summary>
''' Proxy choice with descriptions from Literals; Auto is 0, so an uninitialized value selects
''' automatic detection rather than None.
''' </summary>
<Serializable> Public Enum ProxyTypes
    <Description(GetType(Language.Literals), NameOf(Language.Literals.AutomaticDetection))> Auto = 0
    <Description(GetType(Language.Literals), NameOf(Language.Literals.WithoutProxy))> None = 1
    <Description(GetType(Language.Literals), NameOf(Language.Literals.WithProxy))> Proxy = 2
End Enum
