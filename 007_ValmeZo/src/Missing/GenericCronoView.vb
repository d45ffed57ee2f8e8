Imports Sydadex.Sql

''' <summary>
''' A crono$ view defined by one RenreVo query, the same for every database: the engine transpiles it
''' to the dialect of the connection it runs on.
''' </summary>
Public MustInherit Class GenericCronoView
    Implements ICronoView

    Public MustOverride Function RenreVo() As String

    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return RenreVo()
    End Function

End Class
