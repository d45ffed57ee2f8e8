' Data types a parameter can take, numbered 0 (Numeric) to 5 (BusinessItem), each described
' through Literals; Expression uses the Formula literal.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Enum ParametersDataType
    <Description(GetType(Literals), NameOf(Literals.Numerical))> Numeric
    <Description(GetType(Literals), NameOf(Literals._String))> [String]
    <Description(GetType(Literals), NameOf(Literals._Date))> [Date]
    <Description(GetType(Literals), NameOf(Literals._Boolean))> [Boolean]
    <Description(GetType(Literals), NameOf(Literals.Formula))> [Expression]
    <Description(GetType(Literals), NameOf(Literals.BusinessItem))> [BusinessItem]
End Enum
