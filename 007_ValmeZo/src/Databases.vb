' Defines metadata views under the crono names, each returning the SQL text that produces that
' view's rows. Views based on DialectSydadexView give per-dialect query text through overridden
' properties. Views based on GenericCronoView return one query written against other crono views,
' so they stack: columns reads ansi_columns and joins constraint, identity, default-constraint and
' index views onto it. InformationSchemaCronoView builds its SELECT from a dictionary mapping
' output columns to sources, which a per-dialect hook may edit before the text is emitted.
' DatabasesCronoView can, on Databricks with a live connection, query the engine and return the
' rows as an inline table.
Imports System.Text
Imports Sydadex.Sql
''' <summary>
''' Reads the extended properties attached to the current database itself. In SQL Server's
''' sys.extended_properties, class 0 with major_id and minor_id both 0 marks a database-level
''' property, and DB_NAME() labels every row with the connected database.
''' </summary>
<Name("crono$database_extended_properties")>
Public Class DatabaseExtendedPropertiesCronoView
	Inherits DialectSydadexView
	Implements MetadataDatabaseCronoView

	Public Const ViewName As String = "crono.database_extended_properties"
	''' <summary>
	''' ViewName is a constant, so this identifier is parsed once when the type initialises. The
	''' column-name constants below are the lower-case forms of the aliases the query returns.
	''' </summary>
	Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier
	Public Const DatabasenameColumnName As String = "databasename"
	Public Const ExtendedpropertynameColumnName As String = "extendedpropertyname"
	Public Const ExtendedpropertyvalueColumnName As String = "extendedpropertyvalue"
	Public Overrides ReadOnly Property SqlServerRenreVo As String
		Get
			Return "

SELECT
   DB_NAME()        DatabaseName,
   p.name           ExtendedPropertyName,
   p.value          ExtendedPropertyValue
FROM sys.extended_properties p
WHERE
   p.major_id=0 
   AND p.minor_id=0 
   AND p.class=0



"
		End Get
	End Property
End Class
''' <summary>
''' Pairs each procedure-like object (types P, RF and PC) with its object-level extended properties.
''' Class 1 with minor_id 0 keeps properties set on the object rather than on one of its columns,
''' and major_id is matched to object_id. The text uses filter clauses and USING with renamed pairs,
''' so it is not plain T-SQL.
''' </summary>
<Name("crono$procedure_extended_properties")>
Public Class ProcedureExtendedPropertiesCronoView
	Inherits DialectSydadexView
	Implements MetadataDatabaseCronoView

	Public Const ViewName As String = "crono.procedure_extended_properties"
	Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier
	Public Const SchemanameColumnName As String = "schemaname"
	Public Const ProcedurenameColumnName As String = "procedurename"
	Public Const ExtendedpropertynameColumnName As String = "extendedpropertyname"
	Public Const ExtendedpropertyvalueColumnName As String = "extendedpropertyvalue"
	Public Overrides ReadOnly Property SqlServerRenreVo As String
		Get
			Return "


SELECT
   schemas.name AS SchemaName,	
   sp.name AS ProcedureName, 
   p.name AS ExtendedPropertyName,
   CAST(p.value AS sql_variant) AS ExtendedPropertyValue
FROM sys.all_objects filter (type in ('P','RF','PC')) AS sp
inner join sys.schemas using schema_id
INNER JOIN sys.extended_properties filter (minor_id=0 AND class=1) AS p USING (object_id major_id) 


"
		End Get
	End Property
End Class
''' <summary>
''' Turns the name/value rows of crono.procedure_extended_properties into one row per routine from
''' Crono$Routines. Each left join keeps the rows for one property name, so a routine that lacks a
''' property still appears, with NULL in that column. For example, a routine with Hash and LoadType
''' set but no UserName gets values in hash and loadtype and NULL in username.
''' </summary>
<Name("crono$procedures")>
Public Class ProceduresCronoView
	Inherits DialectSydadexView
	Implements MetadataDatabaseCronoView

	Public Const ViewName As String = "crono.procedures"
	Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier
	Public Const DatabasenameColumnName As String = "databasename"
	Public Const SchemanameColumnName As String = "schemaname"
	Public Const ProcedurenameColumnName As String = "procedurename"
	Public Const ProceduretypeColumnName As String = "proceduretype"
	Public Const LastalteredColumnName As String = "lastaltered"
	Public Const HashColumnName As String = "hash"
	Public Const LoadtypeColumnName As String = "loadtype"
	Public Const SchematablenameColumnName As String = "schematablename"
	Public Const TablenameColumnName As String = "tablename"
	Public Const CronoversionColumnName As String = "cronoversion"
	Public Const UsernameColumnName As String = "username"
	Public Const LastexecuteddateColumnName As String = "lastexecuteddate"
	Public Overrides ReadOnly Property SqlServerRenreVo As String
		Get
			' Each USING pair matches a routine's schema_name and routine_name to the property
			' view's SchemaName and ProcedureName. Each property column takes the type written
			' after its alias.
			Return "

select
	r.database_name DatabaseName,
	r.Schema_Name	SchemaName,
	r.Routine_Name	ProcedureName,
	r.Routine_Type	ProcedureType,
	r.last_altered_date LastAltered,
	ep_hash.ExtendedPropertyValue 				Hash varchar(50),
	ep_load.ExtendedPropertyValue 				LoadType varchar(500),
	eh_schema.ExtendedPropertyValue 			SchemaTableName varchar(50),
	eh_table.ExtendedPropertyValue 				TableName varchar(50),
	ep_version.ExtendedPropertyValue 			CronoVersion varchar(500),
	ep_user.ExtendedPropertyValue 				UserName varchar(500),
	ep_executed.ExtendedPropertyValue 		LastExecutedDate datetime
from Crono$Routines r
left join crono.procedure_extended_properties filter (ExtendedPropertyName='Hash') ep_hash using (schema_name SchemaName, routine_name ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='SchemaTableName') eh_schema using (schema_name SchemaName,routine_name ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='TableName') eh_table using (schema_name SchemaName,routine_name  ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='LoadType') ep_load using (schema_name SchemaName,routine_name  ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='FileName') ep_file using (schema_name SchemaName,routine_name  ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='CronoVersion') ep_version using (schema_name SchemaName,routine_name  ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='UserName') ep_user using (schema_name SchemaName,routine_name  ProcedureName)
left join crono.procedure_extended_properties filter (ExtendedPropertyName='LastExecutedDate') ep_executed using (schema_name SchemaName,routine_name  ProcedureName)


"
		End Get
	End Property
End Class
''' <summary>
''' Same shape as the procedure view, but over sys.tables. Class 1 with minor_id 0 keeps properties
''' on the table itself, not on its columns.
''' </summary>
<Name("crono$table_extended_properties")>
Public Class TableExtendedPropertiesCronoView
	Inherits DialectSydadexView
	Implements MetadataDatabaseCronoView

	Public Const ViewName As String = "crono.table_extended_properties"
	Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier
	Public Const SchemanameColumnName As String = "schemaname"
	Public Const TablenameColumnName As String = "tablename"
	Public Const ExtendedpropertynameColumnName As String = "extendedpropertyname"
	Public Const ExtendedpropertyvalueColumnName As String = "extendedpropertyvalue"
	Public Overrides ReadOnly Property SqlServerRenreVo As String
		Get
			Return "

SELECT
   schemas.name                     SchemaName,	
   tbl.name                         TableName, 
   p.name                           ExtendedPropertyName,
   CAST(p.value AS sql_variant)     ExtendedPropertyValue
FROM sys.tables tbl
inner join sys.schemas using schema_id
INNER JOIN sys.extended_properties filter (minor_id=0 AND class=1) p USING (object_id major_id) 


"
		End Get
	End Property
End Class
''' <summary>
''' Base for views read straight from one INFORMATION_SCHEMA table. A subclass names the table and
''' maps each output column to a source expression. RenreVo turns that map into "source alias"
''' select lines. The Fix hooks are where a subclass drops sources that one engine lacks.
''' </summary>
Public MustInherit Class InformationSchemaCronoView
	Implements ICronoView
	Implements MetadataDatabaseCronoView
       ''' <summary>
       ''' Unqualified table name inside INFORMATION_SCHEMA, for example COLUMNS.
       ''' InformationSchemaTableName adds the schema and the dialect qualifiers.
       ''' </summary>
       Public MustOverride ReadOnly Property TableName As String
       ''' <summary>
       ''' Both overrides build a new dictionary on each read. RenreVo edits one copy and takes
       ''' the column list from another, and that is what keeps removed columns in the output.
       ''' </summary>
       Public MustOverride ReadOnly Property DefaultColumns As System.Collections.Generic.Dictionary(Of String, String)
       Protected Sub New()
       End Sub
       ''' <summary>
       ''' Reads a fresh, unedited dictionary. The set of output columns is therefore the same on
       ''' every dialect, whatever the hooks removed.
       ''' </summary>
       Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
           Get
               Return DefaultColumns.Keys
           End Get
       End Property

       ''' <summary>
       ''' Builds the query in three steps: take a fresh map, let the dialect hook edit it, then
       ''' emit one line per name in ColumnNames. For example, the key database_name with source
       ''' table_catalog gives "table_catalog database_name". A key the hook removed, such as
       ''' collation_name on Databricks, gives "CAST(NULL AS STRING) collation_name". A source of
       ''' Nothing is passed through EmptyIfNull before the line is formatted.
       ''' </summary>
       Public Function RenreVo(request As Sql.TranspileContext) As String Implements ICronoView.RenreVo
           Dim sqldialect = request.SqlDialect
        dim sb=new StringBuilder
           sb.AppendLine("SELECT")
        dim list = new List(Of String)
        DIM dic As Dictionary(Of String, String) = DefaultColumns
        ' The hook runs before any line is written, so each key it removes becomes a NULL
        ' placeholder in the loop below.
        FixColumns(dic, sqldialect)

        ' Walking the unedited names keeps every column present on every engine. ColumnsCronoView
        ' depends on this: it selects collation_name from crono$ansi_columns, and that column is
        ' removed on BigQuery and Databricks.
        For Each columna In ColumnNames
               ' Placeholder for keys the hook removed. It is typed STRING whatever the column
               ' normally holds.
               Dim source As String = "CAST(NULL AS STRING)"
	        If dic.ContainsKey(columna) Then source = dic(columna).EmptyIfNull
               list.Add($"{source} {columna}".TrimAllWhitespace)
        Next
        sb.AppendLine(list.JoinCommaLines.Tabulado)

        ' When the hook cleared the map, the result is "SELECT WHERE 1=0 SELECT ...;". The filter
        ' prefix (the same form ColumnsCronoView uses in its subqueries) yields zero rows that
        ' still carry every column, and no table is read.
        If dic.IsEmpty() Then
	        Return $"SELECT WHERE 1=0 {sb.ToString.TrimEndWhitespaces};"
        Else
	        ' The FROM is added only when at least one source remains, so an engine whose map was
	        ' cleared never touches the table.
	        sb.AppendLine($"FROM {InformationSchemaTableName(sqldialect)}".NoTranslate)
	        Return sb.ToString
        End If
       End Function

       ''' <summary>
       ''' Qualifies TableName for the dialect. COLUMNS becomes INFORMATION_SCHEMA.COLUMNS by
       ''' default, [region-eu].INFORMATION_SCHEMA.COLUMNS on BigQuery, and
       ''' information_schema.columns on PostgreSQL. Subclasses may override this to point
       ''' elsewhere.
       ''' </summary>
       Public Overridable Function InformationSchemaTableName(sqldialect As SqlDialect) As String
        dim tabla = $"INFORMATION_SCHEMA.{TableName}".NoTranslate
        If sqldialect = SqlDialect.BigQuery Then tabla = $"[region-eu].{tabla}".NoTranslate
        ' PostgreSQL names its information schema in lower case, and a quoted name keeps its case.
        If sqldialect = SqlDialect.Postgres Then tabla = tabla.ToLowerInvariant
        Return tabla
       End Function
	''' <summary>
	''' Calls exactly one hook for each listed dialect. A dialect not listed leaves the dictionary
	''' untouched. Every hook does nothing by default, so a subclass overrides only the engines that
	''' differ.
	''' </summary>
	Private Sub FixColumns(dic As Dictionary(Of String, String), dialect As SqlDialect)
		Select Case dialect
			Case SqlDialect.SqlServer
				FixSqlServerColumns(dic)
			Case SqlDialect.Fabric
				FixFabricColumns(dic)
			Case SqlDialect.BigQuery
				FixBigQueryColumns(dic)
			Case SqlDialect.Databricks
				FixDatabricksColumns(dic)
			Case SqlDialect.Redshift
				FixRedshiftColumns(dic)
			Case SqlDialect.Snowflake
				FixSnowflakeColumns(dic)
			Case SqlDialect.Duckdb
				FixDuckDBColumns(dic)
			Case SqlDialect.Postgres
				FixPostgreColumns(dic)
		End Select
	End Sub

	Public Overridable Sub FixFabricColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixDuckDBColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixSnowflakeColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixDatabricksColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixRedshiftColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixSqlServerColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
	End Sub
	Public Overridable Sub FixPostgreColumns(dic As Dictionary(Of String, String))
	End Sub
End Class
''' <summary>
''' Column metadata from INFORMATION_SCHEMA.COLUMNS under the crono column names. ColumnsCronoView
''' reads it as crono$ansi_columns and adds key, identity and index flags.
''' </summary>
<Name("crono$ansi_columns")>
Public Class AnsiColumnsCronoView
	Inherits InformationSchemaCronoView

       ''' <summary>
       ''' This field is declared above ViewName, but ViewName is a constant fixed at compile time,
       ''' so the identifier still gets the right name.
       ''' </summary>
       Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier
       Public Const ViewName As String = "crono.ansi_columns"
       Public Const DatabaseNameColumnName As String = "database_name"
       Public Const SchemaNameColumnName As String = "schema_name"
       Public Const TableNameColumnName As String = "table_name"
       Public Const ColumnNameColumnName As String = "column_name"
       Public Const PositionColumnName As String = "position"
       Public Const ColumnDefaultColumnName As String = "column_default"
       Public Const IsNullableColumnName As String = "is_nullable"
       Public Const DataTypeColumnName As String = "data_type"
       Public Const MaximumLengthColumnName As String = "maximum_length"
       Public Const NumericPrecisionColumnName As String = "numeric_precision"
       Public Const NumericScaleColumnName As String = "numeric_scale"
       Public Const CollationNameColumnName As String = "collation_name"
       Public Overrides ReadOnly Property TableName As String
           Get
               Return "COLUMNS"
           End Get
       End Property
       ''' <summary>
       ''' Keys are output names and values are source expressions. is_nullable maps to a condition
       ''' on the YES/NO text, so the output is a flag rather than that text.
       ''' </summary>
       Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
           Get
               Return New Dictionary(Of String, String) From {
                   {DatabaseNameColumnName, "table_catalog"},
                   {SchemaNameColumnName, "table_schema"},
                   {TableNameColumnName, TableNameColumnName},
                   {ColumnNameColumnName, Nothing},
                   {PositionColumnName, "ordinal_position"},
                   {ColumnDefaultColumnName, Nothing},
                   {IsNullableColumnName, "If(is_nullable='YES')"},
                   {DataTypeColumnName, Nothing},
                   {MaximumLengthColumnName, "character_maximum_length"},
                   {NumericPrecisionColumnName, Nothing},
                   {NumericScaleColumnName, Nothing},
                   {CollationNameColumnName, Nothing}
               }
           End Get
           End Property

       ''' <summary>
       ''' Without collation_name in the map, RenreVo emits "CAST(NULL AS STRING) collation_name" on
       ''' Databricks.
       ''' </summary>
       Public Overrides Sub FixDatabricksColumns(dic As Dictionary(Of String, String))
           dic.Remove(CollationNameColumnName)
       End Sub

       ''' <summary>
       ''' All four removed columns come out as NULL strings on BigQuery, including the numeric
       ''' ones, and no other column changes.
       ''' </summary>
       Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
           dic.Remove(MaximumLengthColumnName)
           dic.Remove(NumericPrecisionColumnName)
           dic.Remove(NumericScaleColumnName)
           dic.Remove(CollationNameColumnName)
       End Sub


   End Class
   ''' <summary>
   ''' Widens each crono$ansi_columns row with flags for primary key, identity, unique, foreign key
   ''' and non-unique index, plus the default constraint name. Every join is a left join on
   ''' database, schema, table and column, so a column absent from a side gets NULL there and its
   ''' if(...) flag is false.
   ''' </summary>
   <Name("crono$columns")>
   Public Class ColumnsCronoView
       Inherits GenericCronoView
       Implements MetadataDatabaseCronoView
       Implements StableCronoView

       Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier

       Public Const ViewName As String = "crono.columns"
       Public Const DatabaseNameColumnName As String = "database_name"
       Public Const SchemaNameColumnName As String = "schema_name"
       Public Const TableNameColumnName As String = "table_name"
       Public Const ColumnNameColumnName As String = "column_name"
       Public Const PositionColumnName As String = "position"
       Public Const ColumnDefaultColumnName As String = "column_default"
       Public Const DataTypeColumnName As String = "data_type"
       Public Const MaximumLengthColumnName As String = "maximum_length"
       Public Const NumericPrecisionColumnName As String = "numeric_precision"
       Public Const NumericScaleColumnName As String = "numeric_scale"
       Public Const CollationNameColumnName As String = "collation_name"
       Public Const IsNullableColumnName As String = "is_nullable"
       Public Const IsPrimaryKeyColumnName As String = "is_primary_key"
       Public Const IsIdentityColumnName As String = "is_identity"
       Public Const IsUniqueColumnName As String = "is_unique"
       Public Const IsNonUniqueIndexColumnName As String = "is_non_unique_index"
       Public Const IsForeignKeyColumnName As String = "is_foreign_key"
       Public Const DefaultConstraintNameColumnName As String = "default_constraint_name"
       Public Const NonUniqueIndexNameColumnName As String = "non_unique_index_name"

       ''' <summary>
       ''' The unique and foreign-key subqueries keep only constraints with one column, and
       ''' max(column_name) is then that single column. A unique constraint on (a, b) counts 2 and
       ''' is dropped, so neither a nor b gets is_unique. Non-unique indexes are filtered the same
       ''' way through columns_count. Primary keys use a semi join with no count, so every column of
       ''' a composite primary key is flagged.
       ''' </summary>
       Public Overrides Function RenreVo() As String
           Return "
select 
	columns.database_name,
	columns.schema_name,
	columns.table_name,
	columns.column_name,
	columns.position,
	columns.column_default,
	columns.data_type,
	columns.maximum_length,
	columns.numeric_precision,
	columns.numeric_scale,
	columns.collation_name,
	columns.is_nullable,
	if(pks.column_name is not null) is_primary_key,
    if(identities.column_name is not null) is_identity,
	if(uniques.column_name is not null) is_unique,
	if(non_unique_index_name is not null) is_non_unique_index,
	if(fks.column_name is not null) is_foreign_key,
    default_constraints.default_constraint_name,
	nonuniques.column_name		non_unique_index_name
from crono$ansi_columns [columns]
left join crono.identities using (database_name,schema_name,table_name,column_name) 
left join (
	select *, YES is_primary_key
	from crono$constraint_columns cols
	semi join crono$table_constraints filter (is_primary_key=YES) tc using (database_name, schema_name, constraint_name)
) pks using (database_name, schema_name,table_name,column_name)
left join (
	select where num_columns=1
	select tc.database_name, tc.schema_name, tc.table_name,tc.constraint_name,count(*) num_columns, max(column_name) column_name
	from crono$constraint_columns cc
	inner join crono$table_constraints filter (is_foreign_key=YES) tc using (database_name, schema_name, table_name,constraint_name)
) fks using (database_name, schema_name,table_name,column_name)
left join (
	select where num_columns=1
	select tc.database_name, tc.schema_name, tc.table_name,tc.constraint_name,count(*) num_columns, max(column_name) column_name
	from crono$constraint_columns cc
	inner join crono$table_constraints filter (is_unique=YES) tc using (database_name, schema_name, table_name,constraint_name)
) uniques using (database_name, schema_name,table_name,column_name)
left join crono.default_constraints  using (database_name,schema_name,table_name,column_name) 
left join (
	select where columns_count=1
	select database_name, schema_name, table_name, index_name, max(column_name) column_name, count(*) columns_count
	from crono.index_columns
	where is_unique=NO
) nonuniques  using (database_name,schema_name,table_name,column_name) 




"
       End Function
End Class
''' <summary>
''' Passes crono.key_column_usage's six columns through unchanged under the crono$constraint_columns
''' name, which ColumnsCronoView joins for primary, foreign and unique keys.
''' </summary>
<Name("crono$constraint_columns")>
Public Class ConstraintColumnsCronoView
	Inherits GenericCronoView
	Implements MetadataDatabaseCronoView
	Implements StableCronoView

       Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier

       Public Const ViewName As String = "crono.constraint_columns"
       Public Const DatabaseNameColumnName As String = "database_name"
       Public Const SchemaNameColumnName As String = "schema_name"
       Public Const TableNameColumnName As String = "table_name"
       Public Const ConstraintNameColumnName As String = "constraint_name"
       Public Const PositionColumnName As String = "position"
       Public Const ColumnNameColumnName As String = "column_name"

       Public Overrides Function RenreVo() As String
           Return "

select 
	database_name,
	schema_name,
	table_name,
	constraint_name,
	position,
	column_name
from crono.key_column_usage

"
       End Function
End Class
''' <summary>
''' Constraint-to-column usage from INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE, with catalog and
''' schema renamed to the crono names.
''' </summary>
<Name("crono$constraint_column_usage")>
Public Class ConstraintColumnUsageCronoView
	Inherits InformationSchemaCronoView
       Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier

       Public Const ViewName As String = "crono.constraint_column_usage"
       Public Const DatabaseNameColumnName As String = "database_name"
       Public Const SchemaNameColumnName As String = "schema_name"
       Public Const TableNameColumnName As String = "table_name"
       Public Const ConstraintNameColumnName As String = "constraint_name"
       Public Const ColumnNameColumnName As String = "column_name"


       Public Overrides ReadOnly Property TableName As String
           Get
               Return "CONSTRAINT_COLUMN_USAGE"
           End Get
       End Property
       ''' <summary>
       ''' The two constraint_* entries are removed before the map is returned, so ColumnNames and
       ''' the select list carry only the five declared columns.
       ''' </summary>
       Public Overrides ReadOnly Property DefaultColumns As Dictionary(Of String, String)
           Get
               Dim dic = New Dictionary(Of String, String) From {
                   {DatabaseNameColumnName, "table_catalog"},
                   {SchemaNameColumnName, "table_schema"},
                   {TableNameColumnName, TableNameColumnName},
                   {ConstraintNameColumnName, ConstraintNameColumnName},
                   {ColumnNameColumnName, ColumnNameColumnName},
                   {"constraint_constraint_name", "constraint_catalog"},
                   {"constraint_schema_name", "consttraint_schema"}
               }
               dic.Remove("constraint_constraint_name")
               dic.Remove("constraint_schema_name")
               Return dic
           End Get
           End Property
       ''' <summary>
       ''' Clearing every source makes RenreVo return an empty result with no FROM instead of
       ''' reading the table on this engine.
       ''' </summary>
       Public Overrides Sub FixBigQueryColumns(dic As Dictionary(Of String, String))
           dic.Clear()
       End Sub
       ''' <summary>
       ''' Same clearing for Snowflake. On both engines the view returns zero rows with its five
       ''' columns as NULL strings.
       ''' </summary>
       Public Overrides Sub FixSnowflakeColumns(dic As Dictionary(Of String, String))
           dic.Clear()
       End Sub
   End Class
''' <summary>
''' Lists each table constraint and, for a foreign key, the constraint it references. fk matches
''' referential constraints by database, schema and constraint name. The second join then finds the
''' referenced constraint by renaming fk's unique_* columns to the table_constraints key.
''' Constraints with no fk match get NULL in every referenced column.
''' </summary>
<Name("crono$constraints")>
Public Class ConstraintsCronoView
	Inherits GenericCronoView
	Implements MetadataDatabaseCronoView
	Implements StableCronoView

       Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier

       Public Const ViewName As String = "crono.constraints"
       Public Const DatabaseNameColumnName As String = "database_name"
       Public Const SchemaNameColumnName As String = "schema_name"
       Public Const TableNameColumnName As String = "table_name"
       Public Const ConstraintNameColumnName As String = "constraint_name"
       Public Const ConstraintTypeColumnName As String = "constraint_type"
       Public Const IsPrimaryKeyColumnName As String = "is_primary_key"
       Public Const IsForeignKeyColumnName As String = "is_foreign_key"
       Public Const IsUniqueColumnName As String = "is_unique"
       Public Const IsCheckColumnName As String = "is_check"
       Public Const UniqueConstraintNameColumnName As String = "unique_constraint_name"
       Public Const UniqueConstraintTypeColumnName As String = "unique_constraint_type"
       Public Const ReferencedDatabaseNameColumnName As String = "referenced_database_name"
       Public Const ReferencedSchemaNameColumnName As String = "referenced_schema_name"
       Public Const ReferencedTableNameColumnName As String = "referenced_table_name"

       Public Overrides Function RenreVo() As String
           Return "
	select 
	tc.database_name,
	tc.schema_name,
	tc.table_name,
	tc.constraint_name,
	tc.constraint_type,
	tc.is_primary_key,
	tc.is_foreign_key,
	tc.is_unique,
	tc.is_check,
    unique_constraint.constraint_name unique_constraint_name,
    unique_constraint.constraint_type unique_constraint_type,
    unique_constraint.database_name referenced_database_name,
    unique_constraint.schema_name referenced_schema_name,
    unique_constraint.table_name referenced_table_name,
from crono$table_constraints tc
left join crono$referential_constraints fk using (database_name, schema_name,constraint_name) 
left join crono$table_constraints unique_constraint using fk(unique_database_name database_name, unique_schema_name schema_name,unique_constraint_name constraint_name)
"
       End Function
End Class
   ''' <summary>
   ''' One row per database, with the same five columns on every dialect. Engines without a value
   ''' emit a typed NULL. is_system_database comes from a fixed name list, except on DuckDB, where
   ''' it comes from the internal flag.
   ''' </summary>
   <Name("crono$databases")>
   Public Class DatabasesCronoView
       Inherits DialectSydadexView
       Implements MetadataDatabaseCronoView
       Implements StableCronoView

       Public Shared ReadOnly Identifier As Sydadex.Sql.IIdentifier = ViewName.ToIdentifier

       Public Const ViewName As String = "crono.databases"
       Public Const DatabaseNameColumnName As String = "database_name"
       Public Const CollationNameColumnName As String = "collation_name"
       Public Const UserAccessColumnName As String = "user_access"
       Public Const StateColumnName As String = "state"
       Public Const IsSystemDatabaseColumnName As String = "is_system_database"

       ''' <summary>
       ''' Flags the four built-in SQL Server databases as system and casts the flag to bit so it
       ''' matches the boolean columns of the other dialects.
       ''' </summary>
       Public Overrides ReadOnly Property SqlServerRenreVo As String
           Get
               Return "
  SELECT
    name AS database_name,
    collation_name,
    user_access_desc AS user_access,
    state_desc AS state,
    CAST(CASE WHEN name IN ('master','tempdb','model','msdb') THEN 1 ELSE 0 END AS bit) AS is_system_database
  FROM sys.databases
"
           End Get
       End Property
       
       ''' <summary>
       ''' Fabric reuses the SQL Server text unchanged.
       ''' </summary>
       Public Overrides ReadOnly Property FabricRenreVo As String
           Get
               Return SqlServerRenreVo
           End Get
       End Property

       ''' <summary>
       ''' Template databases are filtered out. Collation comes from datcollate, while access and
       ''' state have no source here and are NULL.
       ''' </summary>
       Public Overrides ReadOnly Property PostgresRenreVo As String
           Get
               Return "
SELECT
  datname AS database_name,
  datcollate AS collation_name,
  CAST(NULL AS varchar) AS user_access,
  CAST(NULL AS varchar) AS state,
  CAST(CASE WHEN datname IN ('template0','template1','postgres') THEN TRUE ELSE FALSE END AS boolean) AS is_system_database
FROM pg_database
WHERE datistemplate=FALSE
"
           End Get
       End Property

       ''' <summary>
       ''' Same shape as PostgreSQL, but collation is NULL and the name list used for the system
       ''' flag differs.
       ''' </summary>
       Public Overrides ReadOnly Property RedshiftRenreVo As String
           Get
               Return "
SELECT
  datname AS database_name,
  CAST(NULL AS varchar) AS collation_name,
  CAST(NULL AS varchar) AS user_access,
  CAST(NULL AS varchar) AS state,
  CAST(CASE WHEN datname IN ('template0','template1','padb_harvest','dev') THEN TRUE ELSE FALSE END AS boolean) AS is_system_database
FROM pg_database
WHERE datistemplate=FALSE
"
           End Get
       End Property

       ''' <summary>
       ''' Reads Snowflake's database list. Only collation, access and state are NULL placeholders.
       ''' </summary>
       Public Overrides ReadOnly Property SnowflakeRenreVo As String
           Get
               Return "
SELECT
  DATABASE_NAME AS database_name,
  CAST(NULL AS VARCHAR) AS collation_name,
  CAST(NULL AS VARCHAR) AS user_access,
  CAST(NULL AS VARCHAR) AS state,
  CAST(CASE WHEN DATABASE_NAME IN ('SNOWFLAKE','SNOWFLAKE_SAMPLE_DATA') THEN TRUE ELSE FALSE END AS BOOLEAN) AS is_system_database
FROM INFORMATION_SCHEMA.DATABASES

"
           End Get
       End Property

       ''' <summary>
       ''' Static catalog query, used when GetDatabricksRenreVo has no connection to ask.
       ''' </summary>
       Public Overrides ReadOnly Property DatabricksRenreVo As String
           Get
               Return "
SELECT
  catalog_name AS database_name,
  CAST(NULL AS string) AS collation_name,
  CAST(NULL AS string) AS user_access,
  CAST(NULL AS string) AS state,
  CAST(CASE WHEN catalog_name IN ('system','samples') THEN TRUE ELSE FALSE END AS boolean) AS is_system_database
FROM INFORMATION_SCHEMA.CATALOGS

"
           End Get
       End Property

       ''' <summary>
       ''' DuckDB maps its readonly flag to READ_ONLY or READ_WRITE in state and uses its internal
       ''' flag directly as is_system_database.
       ''' </summary>
       Public Overrides ReadOnly Property DuckDbRenreVo As String
           Get
               Return "


SELECT
  database_name,
  CAST(NULL AS varchar) AS collation_name,
  CAST(NULL AS varchar) AS user_access,
  CASE WHEN readonly THEN 'READ_ONLY' ELSE 'READ_WRITE' END AS state,
  internal AS is_system_database
FROM duckdb_databases()

"
           End Get
       End Property

       ''' <summary>
       ''' SCHEMATA has one row per schema, so DISTINCT collapses them to one row per catalog. Every
       ''' row is flagged as non-system, and the region qualifier is fixed to [region-eu].
       ''' </summary>
       Public Overrides ReadOnly Property BigQueryRenreVo As String
           Get
               Return "

SELECT DISTINCT
  catalog_name AS database_name,
  CAST(NULL AS STRING) AS collation_name,
  CAST(NULL AS STRING) AS user_access,
  CAST(NULL AS STRING) AS state,
  CAST(FALSE AS BOOLEAN) AS is_system_database
FROM [region-eu].INFORMATION_SCHEMA.SCHEMATA

"
           End Get
       End Property

       ''' <summary>
       ''' Only Databricks takes the connection-aware path. Every other dialect goes through the
       ''' base class's handling of the per-dialect properties above.
       ''' </summary>
       Public Overrides Function RenreVo(request As TranspileContext) As String
           Dim engine = request.EngineContext
           If request.SqlDialect = SqlDialect.Databricks Then
               Return GetDatabricksRenreVo(engine)
           Else
               Return MyBase.RenreVo(request)
           End If
       End Function

       ''' <summary>
       ''' A Nothing engine or a missing connection falls back to the static query (the ?. makes a
       ''' Nothing engine count as no connection). Otherwise it runs SHOW CATALOGS during this call
       ''' and fills an in-memory table with the view's five columns. TableToRenreVo turns that
       ''' table into the returned text, so the catalogs are those present when the text was built.
       ''' </summary>
       Public Function GetDatabricksRenreVo(ByVal engine As EngineContext) As String
           If engine?.Connection Is Nothing Then Return DatabricksRenreVo

           ' The column order here must match the argument order of dt.Rows.Add below.
           Dim dt As New DataTable
           dt.AddColumn(Of String)(DatabaseNameColumnName)
           dt.AddColumn(Of String)(CollationNameColumnName)
           dt.AddColumn(Of String)(UserAccessColumnName)
           dt.AddColumn(Of String)(StateColumnName)
           dt.AddColumn(Of Boolean)(IsSystemDatabaseColumnName)

           Dim entries As List(Of String) = engine.Connection.ExecuteList(Of String)(
               "SHOW CATALOGS".ToString.FreeSqlToRenreVo
           )

           For Each catalog As String In entries
               ' Compared case-insensitively, so "Samples" counts as system. This list is wider
               ' than the static query's, so dbacademy and workspace are flagged as system only on
               ' this path.
               Dim isSystem As Boolean = catalog.IsInInsensitive({"dbacademy", "samples", "system", "workspace"})
               ' The three Nothing cells fill collation, access and state, matching the NULLs of
               ' the static query.
               dt.Rows.Add(catalog, Nothing, Nothing, Nothing, isSystem)
           Next
           Return dt.TableToRenreVo
       End Function

   End Class
