<Name("crono$column_extended_properties")>
Public Class ColumnExtendedPropertiesCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The same embedded script is returned for every dialect.
    ''' </summary>
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.ColumnExtendedProperties
    End Function

End Class

''' <summary>
''' Muestra todas las columnas de la base de datos en curso
''' </summary>
<Name(CronoViewName.Columns)>
Public Class ColumnsCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView


    ''' <summary>
    ''' Snowflake has its own script; every other dialect shares the default one.
    ''' </summary>
    Public Overrides Function RenreVo(context As ISharedContext) As String
        Return If(context.IsSnowflake, EmbeddedResources.SnowflakeColumns, EmbeddedResources.Columns)
    End Function

End Class
