''' <summary>
''' Enumerates comparison and predicate operators with explicit values 0 to 35, and None is 0, so an
''' unset field reads as no operator. The members from NotDefined on carry the numbering on without
''' gaps. Every later name is an alias for an earlier value: Distinct and Distinto both equal
''' NotEqual (2), for example, so turning 2 back into a name may yield any of the three.
''' </summary>
Public Enum OperatorType
	None = 0
	[Equal] = 1
	NotEqual = 2
	[IsNotDistinct] = 3
	[IsDistinctFrom] = 4
	[In] = 5
	[NotIn] = 6
	[LessThan] = 7
	[GreaterThan] = 8
	[LessOrEqualThan] = 9
	[GraterOrEqualThan] = 10
	[Contains] = 11
	[NotContains] = 12
	StartsWith = 13
	NotStartsWith = 14
	EndsWith = 15
	NotEndsWith = 16
	[Between] = 17
	[IsNull] = 18
	[IsNotNull] = 19

	[Like] = 20
	[NotLike] = 21

	[InSubquery] = 22
	[NotInSubquery] = 23

	[IsInSubquery] = 24
	[IsNotInSubquery] = 25

	[That] = 26
	[NotThat] = 27

	' Operators of ValmeZo's filter predicates.
	NotDefined = 28
	[Select] = 29
	ContainsAll = 30
	Empty = 31
	Exists = 32
	NotExists = 33
	AllThat = 34
	AnyThat = 35

	' Names ValmeZo's predicates give the operators above.
	Igual = [Equal]
	Distinct = NotEqual
	Distinto = NotEqual
	GreaterThanOrEqualTo = [GraterOrEqualThan]
	LessThanOrEqualTo = [LessOrEqualThan]
	LikePattern = [Like]
	NotLikePattern = [NotLike]
	InTheList = [In]
	OutOfTheList = [NotIn]
	InTheSubquery = [InSubquery]
	OutsideTheSubquery = [NotInSubquery]
	IsInTheList = [IsInSubquery]
	IsNotInTheList = [IsNotInSubquery]
	ThatNot = [NotThat]
	EsNull = [IsNull]
	EsNotNull = [IsNotNull]
End Enum
