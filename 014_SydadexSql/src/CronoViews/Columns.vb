' Column-metadata fields like AnsiColumns, but DefaultConstraintName sits at 6 and shifts the
' later values, and IsIdentity and IsComputed are added.
Namespace CronoViews

	Public Enum Columns
		DatabaseName
		SchemaName
		TableName
		ColumnName

		IsPk
		Position
		DefaultConstraintName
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
