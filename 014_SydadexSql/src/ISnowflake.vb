''' <summary>
''' Describes a named snowflake defined by a SELECT and tied to a catalog.
''' </summary>
<SDL("SNOWFLAKE")> Public Interface ISnowflake
    Property Name As String
    Property Definition As SelectStm
    <NoSerialize()> Property Catalog As ICatalog
End Interface
