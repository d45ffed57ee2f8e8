' Fetches a server's accessible folder tree by downloading its AccessibleTreeUrl and deserializing
' the response into accessible paths.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeSydadexServer
    <Extension>
    Public Function AccessibleFolders(server As IServer) As IEnumerable(Of AccessiblePath)
        ' A Nothing server or an empty tree URL yields an empty sequence, not Nothing.
        If server IsNot Nothing AndAlso Not server.AccessibleTreeUrl.IsNullOrEmpty() Then
            Return server.AccessibleTreeUrl.ToUri().DownloadString(CType(Nothing, HttpClientOptions)).SydadexDeserialize(Of IEnumerable(Of AccessiblePath))()
        Else
            Return {}
        End If
    End Function
End Module
