<Name(CronoViewName.Dates)>
Public Class DatesCronoView : Implements ICronoView, CalendarCronoView, StableCronoView

    ''' <summary>
    ''' No column list is kept for this view.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The embedded script is returned unchanged, and the context is not used.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.Dates
    End Function

End Class
