' Supplies per-dialect SQL for table size statistics, one text for Snowflake and one for SQL
' Server, both returning the same nine aliases named by the column constants.
Imports Sydadex.Sql

''' <summary>
''' Dialect view that shows the sizes of the tables in the database.
''' </summary>
<Name("sydadex$table_sizes")>
Public Class TableSizesSydadexView
    Inherits DialectSydadexView

    Public Const ViewName As String = "sydadex.table_sizes"
    Public Const ObjectIdColumnName As String = "object_id"
    Public Const DatabaseNameColumnName As String = "database_name"
    Public Const SchemaNameColumnName As String = "schema_name"
    Public Const TableNameColumnName As String = "table_name"
    Public Const RowCountColumnName As String = "row_count"
    Public Const DiskSpaceKbColumnName As String = "disk_space_kb"
    Public Const DataSpaceKbColumnName As String = "data_space_kb"
    Public Const IndexSpaceKbColumnName As String = "index_space_kb"
    Public Const UnusedSpaceKbColumnName As String = "unused_space_kb"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property SnowflakeRenreVo As String
        Get
            ' Snowflake gives no object id, index or unused breakdown here, so those are NULL, and
            ' BYTES / 1024 fills both disk and data space; only base tables are listed.
            Return "

SELECT
  NULL	object_id,
  TABLE_CATALOG AS database_name,
  TABLE_SCHEMA AS schema_name,
  TABLE_NAME AS table_name,
  ROW_COUNT AS row_count,
  BYTES / 1024 AS disk_space_kb,
  BYTES / 1024 AS data_space_kb,
  NULL AS index_space_kb,
  NULL AS unused_space_kb
FROM INFORMATION_SCHEMA.TABLES
WHERE TABLE_TYPE = 'BASE TABLE'

"
        End Get
    End Property

    Public Overrides ReadOnly Property SqlServerRenreVo As String
        Get
            ' Page counts are multiplied by 8 because SQL Server pages are 8 KB, so 100 reserved
            ' pages give 800 disk_space_kb; index_id below 2 (heap or clustered) counts rows and
            ' data, and 2 or above counts index space.
            Return "


SELECT
	p.object_id,
	db_name(db_id())													database_name,
	OBJECT_SCHEMA_NAME(p.object_id,db_id())								schema_name,
	object_name(p.object_id,db_id())									table_name,
	SUMif(p.index_id<2,p.[row_count])									row_count, -- 0:Heap, 1:Clustered
    8*SUM(p.reserved_page_count)										disk_space_kb, 
    8*sumif(p.index_id<2, p.used_page_count)							data_space_kb, 
    8*SUMif(p.index_id>=2, p.used_page_count)							index_space_kb, 
    8*sum(substraction(p.reserved_page_count,p.used_page_count))		unused_space_kb
from sys.dm_db_partition_stats p


"
        End Get
    End Property

End Class
