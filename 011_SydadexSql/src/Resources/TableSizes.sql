SELECT
	p.object_id,
	DB_NAME()											DatabaseName,
	OBJECT_SCHEMA_NAME(p.object_id)						SchemaName,
	OBJECT_NAME(p.object_id)							TableName,
	SUM(CASE WHEN p.index_id < 2 THEN p.row_count ELSE 0 END)				[RowCount], -- 0:Heap, 1:Clustered
	8 * SUM(p.reserved_page_count)											DiskSpaceKB,
	8 * SUM(CASE WHEN p.index_id < 2 THEN p.used_page_count ELSE 0 END)		DataSpaceKB,
	8 * SUM(CASE WHEN p.index_id >= 2 THEN p.used_page_count ELSE 0 END)	IndexSpaceKB,
	8 * SUM(p.reserved_page_count - p.used_page_count)						UnusedSpaceKB
FROM sys.dm_db_partition_stats p
INNER JOIN sys.tables t ON t.object_id = p.object_id
WHERE t.is_ms_shipped = 0
GROUP BY p.object_id
