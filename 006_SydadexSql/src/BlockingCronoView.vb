<Name(CronoViewName.Blocking)>
Public Class BlockingCronoView : Implements ICronoView, DatabaseCronoView

    ''' <summary>
    ''' The embedded script is returned unchanged, and the dialect is not consulted.
    ''' </summary>
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.Blocking
    End Function

End Class
