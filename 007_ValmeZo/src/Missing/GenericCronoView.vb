Imports Sydadex.Sql

''' <summary>
''' A crono$ view defined by one RenreVo query, the same for every database: the engine transpiles it
''' to the dialect of the connection it runs on.
''' </summary>
Public MustInherit Class GenericCronoView
    Implements ICronoView

    Public MustOverride Function RenreVo() As String

    Public Function RenreVo(request As TranspileContext) As String Implements ICronoView.RenreVo
        Return RenreVo()
    End Function

    ''' <summary>The view keeps no list of its columns: they are those of its query.</summary>
    Public Overridable ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property

End Class
