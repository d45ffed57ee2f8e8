' Propagation options for a sheet. Each member carries a description attribute that names a
' Literals member through NameOf.
Imports ValmeZo.Language.Literals
Imports ValmeZo.Language
Public Enum PropagationMode
    <Sydadex.Sql.Description(GetType(Literals), NameOf(DefaultValue))>
    [Default]
    <Sydadex.Sql.Description(GetType(Literals), NameOf(WithoutPropagation))>
    None
    <Sydadex.Sql.Description(GetType(Literals), NameOf(FromLeftToRight))>
    LeftToRight
    <Sydadex.Sql.Description(GetType(Literals), NameOf(PropagationToAllPanels))>
    Full
End Enum
