''' <summary>
''' Returns the table-sizes query text, picking the Snowflake resource when the context targets
''' Snowflake; the context must not be Nothing.
''' </summary>
<Name("Crono$TableSizes")>
Public Class TableSizesCronoView
    Inherits InformationSchemaCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        If context.IsSnowflake() Then
            Return EmbeddedResources.SnowflakeTableSizes
        End If
        Return EmbeddedResources.TableSizes
    End Function

End Class 'TableSizesCronoView
