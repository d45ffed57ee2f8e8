SELECT
  DB_NAME() AS DatabaseName,
  s.name AS SchemaName,
  o.name AS TableName,
  c.name AS ColumnName,
  CAST(CASE WHEN pkc.column_id IS NULL THEN 0 ELSE 1 END AS bit) AS IsPk,
  c.column_id AS Position,
  dc.name AS DefaultConstraintName,
  dc.definition AS ColumnDefault,
  c.is_nullable AS IsNullable,
  TYPE_NAME(c.user_type_id) AS DataType,
  CASE WHEN c.max_length = -1 THEN -1 WHEN TYPE_NAME(c.user_type_id) IN ('nchar','nvarchar') THEN c.max_length / 2 ELSE c.max_length END AS MaxLength,
  c.precision AS NumericPrecision,
  c.scale AS NumericScale,
  CASE WHEN TYPE_NAME(c.user_type_id) IN ('datetime2','datetimeoffset','time') THEN c.scale END AS DatetimePrecision,
  c.collation_name AS CollationName,
  c.is_identity AS IsIdentity,
  c.is_computed AS IsComputed
FROM sys.columns c
INNER JOIN sys.objects o ON o.object_id = c.object_id AND o.type IN ('U','V')
INNER JOIN sys.schemas s ON s.schema_id = o.schema_id
LEFT JOIN sys.default_constraints dc ON dc.object_id = c.default_object_id
LEFT JOIN (
  SELECT ic.object_id, ic.column_id
  FROM sys.indexes i
  INNER JOIN sys.index_columns ic ON ic.object_id = i.object_id AND ic.index_id = i.index_id
  WHERE i.is_primary_key = 1
) pkc ON pkc.object_id = c.object_id AND pkc.column_id = c.column_id
WHERE o.is_ms_shipped = 0
