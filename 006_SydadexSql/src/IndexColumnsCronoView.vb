<Name(CronoViewName.IndexColumns)>
Public Class IndexColumnsCronoView : Implements ICronoView, MetadataDatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.IndexColumns))
        End Get
    End Property

    ''' <summary>
    ''' The embedded script is returned unchanged, and the context is not used.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.IndexColumns
    End Function

End Class
