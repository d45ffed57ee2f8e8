' Declares the view crono.column_extended_properties, whose SQL Server body returns one row per
' extended property attached to a table column, with its schema, table and column. The constants
' hold the lowercase result column names.
Imports Sydadex.Sql

<Name("crono$column_extended_properties")>
Public Class ColumnExtendedPropertiesCronoView
	Inherits DialectSydadexView
	Implements MetadataDatabaseCronoView

	Public Const ViewName As String = "crono.column_extended_properties"
	Public Const SchemanameColumnName As String = "schemaname"
	Public Const TablenameColumnName As String = "tablename"
	Public Const ColumnnameColumnName As String = "columnname"
	Public Const ExtendedpropertynameColumnName As String = "extendedpropertyname"
	Public Const ExtendedpropertyvalueColumnName As String = "extendedpropertyvalue"
	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

	Public Sub New()
	End Sub

	Public Overrides ReadOnly Property SqlServerRenreVo As String
		Get
			' The column's object_id is matched to major_id and its column_id to minor_id. filter
			' (class=1) keeps only properties of class 1. The value is cast to sql_variant.
			Return "



SELECT
   schemas.name							SchemaName,	
   tbl.name								TableName, 
   clmns.name 							ColumnName,
   p.name 								ExtendedPropertyName,
   CAST(p.value AS sql_variant)			ExtendedPropertyValue
FROM sys.tables AS tbl
inner join sys.schemas using schema_id
INNER JOIN sys.all_columns AS clmns using object_id
INNER JOIN sys.extended_properties filter (class=1)  p using clmns(object_id major_id,column_id minor_id)


"
		End Get
	End Property

End Class
