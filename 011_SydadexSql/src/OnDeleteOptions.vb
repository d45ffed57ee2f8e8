' Five delete actions with values 0 to 4; None, the zero default, has an empty Description, so it
' adds no keyword text.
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
