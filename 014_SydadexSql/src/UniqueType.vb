' Uniqueness kinds with keyword text; None's Description is empty.
Imports System.ComponentModel

Public Enum UniqueType
<Description("")>
None
<Description("UNIQUE")>
Unique
<Description("NONUNIQUE")>
NonUnique
<Description("PRIMARY KEY")>
PrimaryKey
End Enum
