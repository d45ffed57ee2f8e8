' Three join subtypes, each Description its uppercase keyword, with Lookup at value 0.
Imports System.ComponentModel
Public Enum JoinSubType
<Description("LOOKUP")>
[Lookup]
<Description("MULTI")>
Multi
<Description("FILTER")>
Filter
End Enum
