' Lists fourteen column fields with implicit ordinals 0 to 13; reordering any member shifts every
' later value.
Namespace CronoViews

	Public Enum AnsiColumns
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
	End Enum

End Namespace
