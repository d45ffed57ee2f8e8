Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeQuery

#Region "Public methods"
    ''' <summary>
    ''' Returns Nothing when the data source has no Sydadex server, so callers must check the
    ''' result.
    ''' </summary>
    <Extension>
    Public Function SchemaUriToSydadexServer(c As Query, ds As IDataSource) As String
        Dim server = ds.GetSydadexServer()

        If server IsNot Nothing Then
            Return server.GetSchemaUrl(c.RenreVoSinGuids)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same Nothing rule. A catalog location that QueryUrl cannot address makes it throw.
    ''' </summary>
    <Extension>
    Public Function QueryUriToSydadexServer(c As Query, ds As IDataSource, catLocation As IFileLocation) As String
        Dim server = ds.GetSydadexServer()

        If server IsNot Nothing Then
            Return server.QueryUrl(c.RenreVoSinGuids, catLocation)
        Else
            Return Nothing
        End If
    End Function

#End Region
End Module
