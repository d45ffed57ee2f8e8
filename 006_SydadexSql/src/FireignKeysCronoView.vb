''' <summary>
''' Returns the fixed embedded foreign-keys script, with no per-dialect variant unlike the ANSI
''' foreign-keys view.
''' </summary>
<Name(CronoViewName.ForeignKeys)>
Public Class FireignKeysCronoView : Inherits InformationSchemaCronoView
    Implements MetadataDatabaseCronoView

    Public Overrides Function RenreVo(context As TranspileContext) As String
        Return EmbeddedResources.ForeignKeys
    End Function

End Class
