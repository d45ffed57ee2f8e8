<Name("crono$column_extended_properties")>
Public Class ColumnExtendedPropertiesCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.column_extended_properties))
        End Get
    End Property

    ''' <summary>
    ''' The same embedded script is returned for every dialect.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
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
    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return If(context.IsSnowflake, EmbeddedResources.SnowflakeColumns, EmbeddedResources.Columns)
    End Function

End Class
