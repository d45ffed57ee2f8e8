SELECT
  SCHEMA_NAME(fk.schema_id) AS SchemaName,
  fk.name AS ForeignKeyName,
  fk.update_referential_action_desc AS UpdateRule,
  fk.delete_referential_action_desc AS DeleteRule,
  SCHEMA_NAME(t.schema_id) AS TableSchemaName,
  t.name AS TableName,
  c.name AS ColumnName,
  c.is_nullable AS IsNullable,
  TYPE_NAME(c.user_type_id) AS DataType,
  fkc.constraint_column_id AS OrdinalPosition,
  ki.name AS ReferencedPrimaryKeyName,
  SCHEMA_NAME(rt.schema_id) AS ReferencedSchemaName,
  rt.name AS ReferencedTableName,
  rc.name AS ReferencedColumnName,
  fkc.constraint_column_id AS ReferencedOrdinalPosition,
  fk.is_disabled AS IsDisabled
FROM sys.foreign_keys fk
INNER JOIN sys.foreign_key_columns fkc ON fkc.constraint_object_id = fk.object_id
INNER JOIN sys.tables t ON t.object_id = fk.parent_object_id
INNER JOIN sys.columns c ON c.object_id = fkc.parent_object_id AND c.column_id = fkc.parent_column_id
INNER JOIN sys.tables rt ON rt.object_id = fk.referenced_object_id
INNER JOIN sys.columns rc ON rc.object_id = fkc.referenced_object_id AND rc.column_id = fkc.referenced_column_id
LEFT JOIN sys.indexes ki ON ki.object_id = fk.referenced_object_id AND ki.index_id = fk.key_index_id
