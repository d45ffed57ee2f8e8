''' <summary>
''' Declares three routine metadata views. The extended-properties view and the procedures view
''' return fixed embedded scripts. The routines view picks a Snowflake-specific script when the
''' context targets Snowflake.
''' </summary>
<Name("crono$procedure_extended_properties")>
Public Class ProcedureExtendedPropertiesCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            ' Each enum member name becomes an advertised column, ordered by the members'
            ' underlying values.
            Return [Enum].GetNames(GetType(CronoViews.procedure_extended_properties))
        End Get
    End Property

    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.ProcedureExtendedProperties
    End Function

End Class

<Name(CronoViewName.Procedures)>
Public Class ProceduresCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return EmbeddedResources.Procedures
    End Function

End Class

<Name(CronoViewName.Routines)>
Public Class RoutinesCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView


    Public Overrides Function RenreVo(context As TranspileContext) As String
        ' Any non-Snowflake context, whatever its dialect, gets the default routines script.
        Return If(context.IsSnowflake, EmbeddedResources.SnowflakeRoutines, EmbeddedResources.Routines)
    End Function

End Class
