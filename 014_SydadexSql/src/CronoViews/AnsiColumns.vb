' Names the fields of a column-metadata row, DatabaseName at value 0 through CollationName at 13.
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
