' Two procedure kinds: Normal is 0, the default, with no Description, and Main is 1 with the
' Description MAIN.
Imports System.ComponentModel

Public Enum ProcedureType
	Normal
	<Description("MAIN")>
	Main
End Enum
