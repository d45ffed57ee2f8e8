' Three termination options, with None as the zero default and no Description; the other two carry
' SQL option text, such as ROLLBACK IMMEDIATE.
Imports System.ComponentModel

Public Enum Termination

	None
	<Description("NO_WAIT")>
	NoWait
	<Description("ROLLBACK IMMEDIATE")>
	RollbackImmediate

End Enum
