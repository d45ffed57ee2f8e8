SELECT
   s.name AS SchemaName,
   tbl.name AS TableName,
   p.name AS ExtendedPropertyName,
   CAST(p.value AS sql_variant) AS ExtendedPropertyValue
FROM sys.tables tbl
INNER JOIN sys.schemas s ON s.schema_id = tbl.schema_id
INNER JOIN sys.extended_properties p ON p.major_id = tbl.object_id AND p.minor_id = 0 AND p.class = 1
