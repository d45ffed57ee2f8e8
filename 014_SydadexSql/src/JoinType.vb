' Join kinds whose Description holds the keyword text, such as INNER JOIN or CROSS APPLY. Values
' run from InnerJoin at 0 in declaration order.
Imports System.ComponentModel
Public Enum JoinType

	<Description("INNER JOIN")>
	InnerJoin
	<Description("LEFT JOIN")>
	LeftJoin
	<Description("RIGHT JOIN")>
	RightJoin
	<Description("FULL JOIN")>
	FullJoin
	<Description("CROSS JOIN")>
	CrossJoin
	<Description("UNPIVOT")>
	Unpivot
	<Description("ANTI JOIN")>
	AntiJoin
	<Description("SEMI JOIN")>
	SemiJoin
	<Description("CROSS APPLY")>
	CrossApply
	<Description("OUTER APPLY")>
	OuterApply
End Enum
