''' <summary>
''' Comparison operators with None first at value 0, so a default-initialized variable holds None.
''' </summary>
Public Enum OperatorType
None
Equal
NotEqual
IsNotDistinct
IsDistinctFrom
[In]
NotIn
LessThan
GreaterThan
LessOrEqualThan
GraterOrEqualThan
Contains
NotContains
StartsWith
NotStartsWith
EndsWith
NotEndsWith
Between
IsNull
IsNotNull
[Like]
NotLike
InSubquery
NotInSubquery
IsInSubquery
IsNotInSubquery
That
NotThat
End Enum
