' Enumerates join kinds InnerJoin to OuterApply as values 0 to 9, each with its SQL keyword as
' Description. Inner and Left are aliases that share the values 0 and 1.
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
	' Names ValmeZo gives the joins above.
	Inner = InnerJoin
	Left = LeftJoin
End Enum
