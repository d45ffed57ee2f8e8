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
	' Priority_1 (CommonBusinessItem) comes before VeryHigh: the catalog's BUSINESS ITEM is read as a
	' CommonBusinessItem, not as the AuthorizedBusinessItem copy (VeryHigh) that shares its SDL name.
	Priority_1 = -1
	LowerTheBetter = Normal
	Group = Normal
	' Catalog (CubeCatalog; the cube's and authorized copies of items): below the catalog a file holds (CommonCatalog).
	Catalog = Low
	Dashboard = Normal
	DataTypes = Normal
	SelectedRowPredicate = Normal
	MultiPredicate = Normal
	ReferencedObjects = Normal
	VeryLow = Low
	' Authorization (TalviRia's AuthorizationVM; its other copy in 010 gives Low).
	Authorization = Low
End Enum
