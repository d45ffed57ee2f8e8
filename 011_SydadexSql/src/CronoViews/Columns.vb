' Holds the fourteen fields of AnsiColumns at the same ordinals 0 to 13, then IsIdentity (14) and
' IsComputed (15).
Namespace CronoViews

	Public Enum Columns
		DatabaseName
		SchemaName
		TableName
		ColumnName
		IsPk
        Position
		ColumnDefault
		IsNullable
		DataType
        MaxLength
		NumericPrecision
		NumericScale
        DatetimePrecision
        CollationName
		IsIdentity
		IsComputed
	End Enum

End Namespace
