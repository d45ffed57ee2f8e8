' Sort direction, each with a description from Literals; the values are fixed at None 0, Asc 1 and
' Desc 2.
Imports Sydadex.Sql

<Serializable> Public Enum OrderMode

    <Description(GetType(Language.Literals), NameOf(Language.Literals.None))> None = 0
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Ascending))> Asc = 1
    <Description(GetType(Language.Literals), NameOf(Language.Literals.Descending))> Desc = 2

End Enum
