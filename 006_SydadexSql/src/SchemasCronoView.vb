''' <summary>
''' Returns the Snowflake-specific schemas script when the context targets Snowflake, and the
''' default schemas script otherwise.
''' </summary>
<Name(CronoViewName.Schemas)>
Public Class SchemasCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView


    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return If(context.IsSnowflake, EmbeddedResources.SnowflakeSchemas, EmbeddedResources.Schemas)
    End Function

End Class
