''' <summary>
''' Returns the fixed embedded parameters script whatever the dialect, unlike the views that branch
''' on Snowflake.
''' </summary>
<Name(CronoViewName.Parameters)>
Public Class ParametersCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return EmbeddedResources.Parameters
    End Function

End Class
