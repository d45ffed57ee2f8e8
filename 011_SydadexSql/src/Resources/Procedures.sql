SELECT
	DB_NAME() AS DataBaseName,
	s.name AS SchemaName,
	o.name AS ProcedureName,
	o.type_desc AS ProcedureType,
	o.modify_date AS LastAltered,
	CAST(MAX(CASE WHEN p.name = 'Hash' THEN p.value END) AS varchar(50)) AS Hash,
	CAST(MAX(CASE WHEN p.name = 'LoadType' THEN p.value END) AS varchar(500)) AS LoadType,
	CAST(MAX(CASE WHEN p.name = 'SchemaTableName' THEN p.value END) AS varchar(50)) AS SchemaTableName,
	CAST(MAX(CASE WHEN p.name = 'TableName' THEN p.value END) AS varchar(50)) AS TableName,
	CAST(MAX(CASE WHEN p.name = 'CronoVersion' THEN p.value END) AS varchar(500)) AS CronoVersion,
	CAST(MAX(CASE WHEN p.name = 'UserName' THEN p.value END) AS varchar(500)) AS UserName,
	CAST(MAX(CASE WHEN p.name = 'LastExecutedDate' THEN p.value END) AS datetime) AS LastExecutedDate
FROM sys.procedures o
INNER JOIN sys.schemas s ON s.schema_id = o.schema_id
LEFT JOIN sys.extended_properties p ON p.major_id = o.object_id AND p.minor_id = 0 AND p.class = 1
GROUP BY s.name, o.name, o.type_desc, o.modify_date
