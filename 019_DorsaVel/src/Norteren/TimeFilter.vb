' Time ranges for filtering. Each member's Description attribute refers to the Literals entry of
' the same name, which gives the member a localized label rather than its identifier.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Norteren
Public Enum TimeFilter
    <Description(GetType(Literals), NameOf(Literals.All))>
    All
    <Description(GetType(Literals), NameOf(Literals.Today))>
    Today
    <Description(GetType(Literals), NameOf(Literals.Yesterday))>
    Yesterday
    <Description(GetType(Literals), NameOf(Literals.ThisWeek))>
    ThisWeek
    <Description(GetType(Literals), NameOf(Literals.PreviousWeek))>
    PreviousWeek
    <Description(GetType(Literals), NameOf(Literals.ThisMonth))>
    ThisMonth
    <Description(GetType(Literals), NameOf(Literals.PreviousMonth))>
    PreviousMonth
End Enum
End Namespace
