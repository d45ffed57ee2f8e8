SELECT
  name AS DatabaseName,
  create_date AS CreationDate,
  compatibility_level AS CompatibilityLevel,
  collation_name AS CollationName,
  user_access_desc AS UserAccess,
  is_read_only AS IsReadOnly,
  is_auto_shrink_on AS IsAutoShrink,
  state_desc AS State,
  recovery_model_desc AS RecoveryModel,
  containment_desc AS Containment,
  CAST(CASE WHEN name IN ('master','tempdb','model','msdb') THEN 1 ELSE 0 END AS bit) AS IsSystemDatabase
FROM sys.databases
