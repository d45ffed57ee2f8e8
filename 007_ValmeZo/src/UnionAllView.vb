Imports Sydadex.Sql


''' <summary>
''' Plantilla tabla union all @unionall
''' </summary>
Partial Class UnionAllView

    Implements EtlSydadexView

#Region "Sydadex$ sql"
    Public Const ViewName As String = "sydadex.unionall"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()


    ''' <summary>
    ''' Query whose result lines each give one member of the union.
    ''' </summary>
    Public Property Tables As IQueryStatement

#End Region

End Class
