SELECT
   s.name AS SchemaName,
   tbl.name AS TableName,
   c.name AS ColumnName,
   p.name AS ExtendedPropertyName,
   CAST(p.value AS sql_variant) AS ExtendedPropertyValue
FROM sys.tables tbl
INNER JOIN sys.schemas s ON s.schema_id = tbl.schema_id
INNER JOIN sys.all_columns c ON c.object_id = tbl.object_id
INNER JOIN sys.extended_properties p ON p.major_id = c.object_id AND p.minor_id = c.column_id AND p.class = 1
