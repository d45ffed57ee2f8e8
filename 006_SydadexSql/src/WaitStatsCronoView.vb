''' <summary>
''' wait_type: es el identificador maestro del tipo de espera, se usa para filtrar
''' </summary>
<Name("crono$wait_stats")>
Public Class WaitStatsCronoView : Implements ICronoView, DatabaseCronoView

    ''' <summary>
    ''' The script is returned verbatim; with the context ignored, every call gives the same text.
    ''' </summary>
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.WaitStats
    End Function

End Class
