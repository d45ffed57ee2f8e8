''' <summary>
''' Three bulk-load modes: plain, after truncating, or after deleting.
''' </summary>
Friend Enum TipoBulkInsert
BulkInsert
TruncateAndBulkInsert
DeleteAndBulkInsert
End Enum
