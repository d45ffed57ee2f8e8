Imports Sydadex.Sql

''' <summary>
''' Propagation choices with written values and descriptions from Literals. Default (0) is separate
''' from None (1), so a field left at zero means Default, not no propagation.
''' </summary>
<Serializable> Public Enum PropagationMode

    <Description(GetType(Language.Literals), NameOf(Language.Literals.DefaultValue))> [Default] = 0
    <Description(GetType(Language.Literals), NameOf(Language.Literals.WithoutPropagation))> None = 1
    <Description(GetType(Language.Literals), NameOf(Language.Literals.FromLeftToRight))> LeftToRight = 2
    <Description(GetType(Language.Literals), NameOf(Language.Literals.PropagationToAllPanels))> Full = 3
End Enum
