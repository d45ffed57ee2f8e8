' Describes a SQL Server connection whose database is a file attached at connect time, taken
' either from a local path or from a download location. The connection string is built on each
' read from the server, the database name and the file that AttachFile resolves. Save writes
' downloaded bytes to that same path, and DownloadUri checks the Download address before use.
Imports Sydadex.Sql
Imports Sydadex.Sql.CoreModule
Imports System.IO
Imports System.Net
Imports System.ComponentModel
Imports System.Text.Json.Serialization

Imports ValmeZo.Language

' SerializationPriority: Sydadex.Sql keeps a shorter DatasourceSqlServerFile under the same SDL name; this one, which DataProvider.Create
' and the bulk loads take, is the one a SQL SERVER FILE CONNECTION is read as.
<SDL("SQL SERVER FILE CONNECTION", SerializationModes.Json)>
<SerializationPriority(SerializationPriorities.High)>
<Image(Images16.Document, Images32.Document)>
Public Class DatasourceSqlServerFile
    Inherits DataSourceBase

    Public Property Server As String
    Public Property DatabaseName As String
    Public Property Attach As String
    Public Property Download As String
    Public Property DownloadDirectory As String

    ''' <summary>An attached database file is served by SQL Server.</summary>
    <JsonIgnore>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return DataProviderType.SqlServer
        End Get
    End Property

    <JsonIgnore>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            Return Sydadex.Sql.SqlConnectionStringBuilder.GetConnection(Server, DatabaseName, AttachFile())
        End Get
    End Property

    Public Function AttachFile() As FileInfo
        ' Attach takes precedence. Otherwise the file name part of Download is placed in
        ' DownloadDirectory, and both must be set for this. A DownloadDirectory of {TEMP} and a
        ' Download ending in /db.mdf give the temp directory's db.mdf.
        Dim fileName As String = Nothing
        If Attach IsNot Nothing Then
            fileName = Attach
        ElseIf DownloadDirectory IsNot Nothing And Download IsNot Nothing Then
            fileName = Path.Combine(DownloadDirectory, Path.GetFileName(Download))
        End If
        If fileName IsNot Nothing Then
            fileName = fileName.Replace("{TEMP}".NoTranslate, Directories.TempDirectory.FullName)
            fileName = fileName.Replace("{MYDOCUMENTS}".NoTranslate, Directories.MyDocumentsDirectory.FullName)
            Return New FileInfo(fileName)
        Else
            ' With neither source set, the result is Nothing, which Save does not handle.
            Return Nothing
        End If
    End Function

    Friend Sub Save(data As Byte())
        ' Any existing file is deleted before the new bytes are written.
        If AttachFile.Exists Then AttachFile.Delete()
        File.WriteAllBytes(AttachFile.FullName, data)
    End Sub

    Public Function DownloadUri() As Uri
        If Download Is Nothing Then Return Nothing
        ' Only absolute, well-formed addresses are accepted; anything else raises a QueryException
        ' that includes the address.
        If Not Uri.IsWellFormedUriString(Download, UriKind.Absolute) Then
            Throw New QueryException($"{Literals.InvalidDownloadUrl}: {Download}", Nothing)
        End If
        Return New Uri(Download)
    End Function

    Public Event DownloadProgressChanged As DownloadProgressChangedEventHandler
    Public Event DownloadDataCompleted As AsyncCompletedEventHandler

End Class
