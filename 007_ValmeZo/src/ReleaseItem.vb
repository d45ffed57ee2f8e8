' Describes one release (version, availability window, mode, package location, size and hash) and
' retrieves its NuGet package. NugetFileUrl builds the package address from UpdateLocation,
' ReleaseName and Version. Download, UnzipNugetInto, S3Key and BucketName all derive from that
' address.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text.Json.Serialization
Imports System.Xml.Serialization
Imports Sydadex.Sql

Public Class ReleaseItem
    Property [IdRelease] As Integer?
    ''' <summary>
    ''' Artifact Name
    ''' </summary>
    Property ReleaseName As String
    Property ProductDescription As String
    Property ReleaseDescription As String
    Property Version As String
    Property MajorVersion As Integer?
    Property MinorVersion As Integer?
    Property [Date] As Date?
    ''' <summary>
    ''' Disponibilidad desde
    ''' </summary>
    Property StartDate As Date?
    ''' <summary>
    ''' Disponibilidad hasta
    ''' </summary>
    Property ExpirationDate As Date?
    Property ReleaseMode As String
    Property SetupName As String
    Property SetupUri As String
    Property UpdateLocation As String
    Property Hash As String
    Property FileName As String
    Property Length As Integer?
    Property EmergencyStop As Boolean

    Function SystemVersion() As System.Version
        Return Version.TryToVersion
    End Function

    Function NugetFileUrl() As Uri
        ' Package name is ReleaseName, then Version3 of the parsed Version, then "-full.nupkg",
        ' appended to UpdateLocation.
        Dim filename = $"{ReleaseName}-{Version.TryToVersion.Version3}-full.nupkg".NoTranslate
        Return UpdateLocation.ToUri.CombineUrl(filename)
    End Function

    Function Download() As FileInfo
        Dim downloadsDir = TempDirectory.CombineDirectory("Update Downloads")
        downloadsDir.CreateIfNotExists
        Dim f = downloadsDir.Combine(NugetFileUrl.GetFilename)

        ' A cached download is reused when its size equals Length. If Length is Nothing, the
        ' comparison gives Nothing, GetValueOrDefault gives False, and any existing file is
        ' reused.
        If f.Exists Then
            Dim localLength = f.Length
            Dim http = Length
            Dim notSame As Boolean? = localLength <> http
            If Not notSame.GetValueOrDefault Then Return f
        End If

        Dim timeout = 2.MinutesToTimeSpan
        NugetFileUrl.DownloadTo(f, timeout)

        Return f
    End Function


    Sub UnzipNugetInto(dir As DirectoryInfo)
        ' Fetches its own copy through DownloadInTempDirectory, independent of the cache used by
        ' Download.
        Dim zip = NugetFileUrl.DownloadInTempDirectory
        zip.UnzipNugetTo(dir, Nothing)
    End Sub


    <JsonIgnore>
    ReadOnly Property S3Key As String
        Get
            ' First path segment is dropped: for path "/bucket/releases/App-full.nupkg" the key is
            ' "releases/App-full.nupkg".
            Return NugetFileUrl.AbsolutePath.TrimSlashes.SplitSlashes.Skip(1).Join("/")
        End Get
    End Property

    <JsonIgnore>
    ReadOnly Property BucketName As String
        Get
            ' First path segment of the package address, "bucket" for the path above.
            Return NugetFileUrl.AbsolutePath.TrimSlashes.SplitSlashes.First
        End Get
    End Property

End Class
