''' <summary>
''' Holds a snowflake's name, defining SELECT and catalog, and on initialization links the
''' definition's FROM clause back to this snowflake. The companion module reads tables and joins
''' through that same FROM clause and hands null results to EmptyIfNull when the definition or
''' clause is absent.
''' </summary>
Friend Class Snowflake
    Implements ISnowflake, IInitialize

    Public Property Catalog As ICatalog Implements ISnowflake.Catalog
    Public Property Name As String Implements ISnowflake.Name
    Public Property Definition As SelectStm Implements ISnowflake.Definition

    Public Sub Initialize(opt As InitializationOptions) Implements IInitialize.Initialize
        ' Linking is skipped when either the definition or its FROM clause is missing.
        If Definition?.FromClause IsNot Nothing Then Definition.FromClause.Snowflake = Me
    End Sub
End Class

Friend Module ExtensionesDeSnowflake
    Private Function FromClause(snowflake As ISnowflake) As FromClause
        Return snowflake.Definition?.FromClause
    End Function

    Public Function Tables(snowflake As ISnowflake) As IEnumerable(Of QueryTable)
        Return EmptyIfNull(Of QueryTable)(FromClause(snowflake)?.Tables)
    End Function

    Public Function Joins(snowflake As ISnowflake) As IEnumerable(Of IJoin)
        Return EmptyIfNull(Of IJoin)(FromClause(snowflake)?.CatalogSchema.Joins)
    End Function
End Module
