<Name(CronoViewName.Dates)>
Public Class DatesCronoView : Implements ICronoView, CalendarCronoView, StableCronoView

    ''' <summary>
    ''' The embedded script is returned unchanged, and the context is not used.
    ''' </summary>
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.Dates
    End Function

End Class
