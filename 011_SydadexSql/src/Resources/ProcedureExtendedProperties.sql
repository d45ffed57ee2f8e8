SELECT
   s.name AS SchemaName,
   sp.name AS ProcedureName,
   p.name AS ExtendedPropertyName,
   CAST(p.value AS sql_variant) AS ExtendedPropertyValue
FROM sys.all_objects sp
INNER JOIN sys.schemas s ON s.schema_id = sp.schema_id
INNER JOIN sys.extended_properties p ON p.major_id = sp.object_id AND p.minor_id = 0 AND p.class = 1
WHERE sp.type IN ('P','RF','PC')
