SELECT
  DB_NAME() AS DatabaseName,
  s.name AS SchemaName,
  USER_NAME(s.principal_id) AS SchemaOwner,
  CAST(NULL AS varchar(128)) AS CharacterSet,
  SUM(CASE WHEN o.type = 'V' THEN 1 ELSE 0 END) AS ViewsCount,
  SUM(CASE WHEN o.type = 'U' THEN 1 ELSE 0 END) AS TablesCount,
  SUM(CASE WHEN o.type IN ('FN','IF','TF','FS','FT') THEN 1 ELSE 0 END) AS FunctionsCount,
  SUM(CASE WHEN o.type IN ('P','PC') THEN 1 ELSE 0 END) AS ProceduresCount,
  COUNT(o.object_id) AS ObjectsCount
FROM sys.schemas s
LEFT JOIN sys.objects o ON o.schema_id = s.schema_id AND o.is_ms_shipped = 0
GROUP BY s.name, s.principal_id
