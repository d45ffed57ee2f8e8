SELECT
  DB_NAME() AS DatabaseName,
  s.name AS SchemaName,
  t.name AS TableName,
  pk.name AS PrimaryKeyConstraintName,
  (SELECT SUM(p.row_count) FROM sys.dm_db_partition_stats p WHERE p.object_id = t.object_id AND p.index_id < 2) AS [RowCount],
  (SELECT 8 * SUM(p.reserved_page_count) FROM sys.dm_db_partition_stats p WHERE p.object_id = t.object_id) AS DiskSpaceKB,
  t.create_date AS CreationDate,
  t.modify_date AS ModifiedDate,
  pr.SchemaName AS SchemaProcedureName,
  pr.ProcedureName,
  pr.LoadType,
  pr.LastExecutedDate,
  pr.LastAltered AS ProcedureLastAltered,
  CAST((SELECT ep.value FROM sys.extended_properties ep WHERE ep.major_id = t.object_id AND ep.minor_id = 0 AND ep.class = 1 AND ep.name = 'BulkDate') AS datetime) AS BulkDate
FROM sys.tables t
INNER JOIN sys.schemas s ON s.schema_id = t.schema_id
LEFT JOIN sys.key_constraints pk ON pk.parent_object_id = t.object_id AND pk.type = 'PK'
LEFT JOIN (
  SELECT
    s2.name AS SchemaName,
    o.name AS ProcedureName,
    o.modify_date AS LastAltered,
    CAST(MAX(CASE WHEN p.name = 'SchemaTableName' THEN p.value END) AS varchar(128)) AS SchemaTableName,
    CAST(MAX(CASE WHEN p.name = 'TableName' THEN p.value END) AS varchar(128)) AS TableName,
    CAST(MAX(CASE WHEN p.name = 'LoadType' THEN p.value END) AS varchar(500)) AS LoadType,
    CAST(MAX(CASE WHEN p.name = 'LastExecutedDate' THEN p.value END) AS datetime) AS LastExecutedDate
  FROM sys.procedures o
  INNER JOIN sys.schemas s2 ON s2.schema_id = o.schema_id
  INNER JOIN sys.extended_properties p ON p.major_id = o.object_id AND p.minor_id = 0 AND p.class = 1
  GROUP BY s2.name, o.name, o.modify_date
) pr ON pr.SchemaTableName = s.name AND pr.TableName = t.name
WHERE t.is_ms_shipped = 0
