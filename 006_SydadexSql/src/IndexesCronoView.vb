''' <summary>
''' Returns the embedded indexes script, or for Snowflake a query with the same column names that
''' yields no rows.
''' </summary>
<Name(CronoViewName.Indexes)>
Public Class IndexesCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        ' WHERE 1=0 keeps the result empty while still exposing the column shape.
        Return If(context.IsSnowflake,
            "SELECT
  NULL AS ObjectId,
  NULL AS IndexId,
  NULL AS IndexName,
  NULL AS IsClustered,
  NULL AS IsUnique,
  NULL AS IsPrimaryKey,
  NULL AS IsDisabled,
  NULL AS SchemaName,
  NULL AS TableName,
  NULL AS ColumnsCount,
  NULL AS ColumnName,
  NULL AS ConstraintName,
  NULL AS [RowCount],
  NULL AS IndexSpaceKB
from row(NULL)
WHERE 1=0",
            EmbeddedResources.Indexes)
    End Function


End Class
