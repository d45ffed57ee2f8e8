' Four uniqueness kinds with values 0 to 3, each with its keyword as Description; None, the
' default, has an empty one.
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
