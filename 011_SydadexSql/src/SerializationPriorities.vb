''' <summary>
''' Values run from VeryHigh (0) to NoDeserialize (4), so comparisons by value follow this
''' order.
''' </summary>
Public Enum SerializationPriorities
       VeryHigh
       High
	Normal
	Low
	NoDeserialize
	' Names ValmeZo's classes give their priority, joined to the level they stand for.
	First = VeryHigh
	Highest = VeryHigh
	Priority_1 = VeryHigh
	LowerTheBetter = Normal
	Group = Normal
	Catalog = Normal
	Dashboard = Normal
	DataTypes = Normal
	SelectedRowPredicate = Normal
	MultiPredicate = Normal
	ReferencedObjects = Normal
	VeryLow = Low
End Enum
