' Same generation as UnionAllView with UNION instead of UNION ALL, giving SELECT * FROM UNION
' (...); the shadowed ViewName and Identifier give it its own name.
Imports Sydadex.Sql


''' <summary>
''' Plantilla tabla union all @union
''' </summary>
<Sydadex.Sql.Name("Sydadex$Union")>
Class UnionView
    Inherits UnionAllView
    Implements EtlSydadexView


#Region "Sydadex$ sql"
    Public Shadows Const ViewName As String = "sydadex.union"
    Public Shadows Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

    Public Overrides ReadOnly Property UnionType As String
        Get
            Return "UNION"
        End Get
    End Property

#End Region

End Class
