''' <summary>
''' wait_type: es el identificador maestro del tipo de espera, se usa para filtrar
''' </summary>
<Name("crono$wait_stats")>
Public Class WaitStatsCronoView : Implements ICronoView, DatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.wait_stats))
        End Get
    End Property

    ''' <summary>
    ''' The script is returned verbatim; with the context ignored, every call gives the same text.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.WaitStats
    End Function

End Class
