<Name(CronoViewName.Blocking)>
Public Class BlockingCronoView : Implements ICronoView, DatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.Blocking))
        End Get
    End Property

    ''' <summary>
    ''' The embedded script is returned unchanged, and the dialect is not consulted.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.Blocking
    End Function

End Class
