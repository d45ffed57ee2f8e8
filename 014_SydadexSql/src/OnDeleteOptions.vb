' Delete referential actions with their SQL text; None maps to an empty Description.
Imports System.ComponentModel

Public Enum OnDeleteOptions
<Description("")>
None
<Description("CASCADE")>
Cascade
<Description("SET NULL")>
SetNull
<Description("SET DEFAULT")>
SetDefault
<Description("NO ACTION")>
NoAction
End Enum
