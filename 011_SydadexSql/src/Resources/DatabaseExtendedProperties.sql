SELECT
   DB_NAME()        DatabaseName,
   p.name           ExtendedPropertyName,
   p.value          ExtendedPropertyValue
FROM sys.extended_properties p
WHERE
   p.major_id=0 
   AND p.minor_id=0 
   AND p.class=0
