SELECT
  s.name AS SchemaName,
  t.name AS TableName,
  MAX(CASE WHEN p.name = 'AuditIdColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditIdColumn,
  MAX(CASE WHEN p.name = 'AuditParentIdColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditParentIdColumn,
  MAX(CASE WHEN p.name = 'AuditRootIdColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditRootIdColumn,
  MAX(CASE WHEN p.name = 'AuditStartDateColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditStartDateColumn,
  MAX(CASE WHEN p.name = 'AuditEndDateColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditEndDateColumn,
  MAX(CASE WHEN p.name = 'AuditDescriptionColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditDescriptionColumn,
  MAX(CASE WHEN p.name = 'AuditRowsCountColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditRowsCountColumn,
  MAX(CASE WHEN p.name = 'AuditMessageErrorColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditMessageErrorColumn,
  MAX(CASE WHEN p.name = 'AuditUserColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditUserColumn,
  MAX(CASE WHEN p.name = 'AuditSpidColumn' THEN CAST(p.value AS varchar(128)) END) AS AuditSpidColumn
FROM sys.tables t
INNER JOIN sys.schemas s ON s.schema_id = t.schema_id
INNER JOIN sys.extended_properties p ON p.major_id = t.object_id AND p.minor_id = 0 AND p.class = 1
WHERE p.name LIKE 'Audit%Column'
GROUP BY s.name, t.name
