SELECT
  DB_NAME() AS DatabaseName,
  SCHEMA_NAME(o.schema_id) AS SchemaName,
  o.name AS FunctionName,
  o.type_desc AS FunctionType,
  o.modify_date AS LastAltered
FROM sys.objects o
WHERE o.type IN ('FN','IF','TF','FS','FT') AND o.is_ms_shipped = 0
