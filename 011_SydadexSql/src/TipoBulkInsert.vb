''' <summary>
''' Three bulk-load modes with values 0 to 2: plain BulkInsert, the default, then the same preceded
''' by a truncate or by a delete.
''' </summary>
Friend Enum TipoBulkInsert
	BulkInsert
	TruncateAndBulkInsert
	DeleteAndBulkInsert
End Enum
