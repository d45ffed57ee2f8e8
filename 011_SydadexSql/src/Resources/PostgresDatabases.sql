SELECT
  datname AS DatabaseName,
  CAST(NULL AS timestamp) AS CreationDate,
  CAST(NULL AS integer) AS CompatibilityLevel,
  datcollate AS CollationName,
  CASE WHEN datallowconn THEN 'MULTI_USER' ELSE 'NO_CONNECTIONS' END AS UserAccess,
  FALSE AS IsReadOnly,
  FALSE AS IsAutoShrink,
  'ONLINE' AS State,
  CAST(NULL AS varchar) AS RecoveryModel,
  CAST(NULL AS varchar) AS Containment,
  CASE WHEN datname IN ('template0','template1','postgres') THEN TRUE ELSE FALSE END AS IsSystemDatabase
FROM pg_database
WHERE datistemplate = FALSE
