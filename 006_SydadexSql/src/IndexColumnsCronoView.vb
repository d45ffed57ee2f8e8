<Name(CronoViewName.IndexColumns)>
Public Class IndexColumnsCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The embedded script is returned unchanged, and the context is not used.
    ''' </summary>
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.IndexColumns
    End Function

End Class
