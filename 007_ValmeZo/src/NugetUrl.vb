' Points at an application's update folder, which is "updates/{appName}" under the updates bucket.
' It reads that folder's release log. Every member combines the folder URL with a fixed file name
' or a package name. LastRelease and LastNugetPackage rely on the log order set by ReleasesLogs.
Imports System.IO
Imports Sydadex.Sql

''' <summary>
''' Clase que representa las capacidades de subidas de nuget de un bucket.
''' </summary>
Public Class NugetUrl
  Public Sub New(ByVal url)
    Me.Url = url
  End Sub

  Public Const ReleasesName As String = "RELEASES"
  Public Const LastJson As String = "last.json"
  Public Const HistoryJson As String = "history.json"
  Public Const LastTxt As String = "last.txt"
  Public Const LogFilename As String = "log.txt"

  Public Sub New(ByVal appName As String)
    Me.New(UpdatesBucket.Uri.CombineUrl(String.Format("updates/{0}", appName)))
  End Sub

  Public ReadOnly Property Exists() As Boolean
    Get
      ' The folder counts as existing when its RELEASES file is reachable.
      Return SquirrelReleaseUrl.Accesible
    End Get
  End Property

  Public ReadOnly Property SquirrelReleaseUrl() As Uri
    Get
      Return Url.CombineUrl(ReleasesName)
    End Get
  End Property

  Public Readonly Property Url As Uri

  Public ReadOnly Property ReleasesLogs As IEnumerable(Of ReleaseLog)
    Get
      ' A null result becomes empty, entries are sorted by StartTime, and an empty sequence turns
      ' into Nothing.
      Return (Url.CombineUrl(LogFilename).TrySydadexDeserialize(Of List(Of ReleaseLog)).EmptyIfNull).OrderBy(Function(i) i.StartTime).NullIfEmpty
    End Get
  End Property

  Public ReadOnly Property LastRelease() As ReleaseLog
    Get
      Return ReleasesLogs.LastOrDefault
    End Get
  End Property

  Public ReadOnly Property LastNugetPackage() As Uri
    Get
      Dim last = LastRelease
      ' Only nuget releases yield a package URL.
      If last IsNot Nothing AndAlso last.IsNuget Then Return Url.CombineUrl(last.NugetName)
      Return Nothing
    End Get
  End Property

  Public Sub UnzipNugetInto(ByVal release As ReleaseLog, ByVal dir As DirectoryInfo)
    ' The package is downloaded to a temporary directory first and then unzipped into dir.
    Url.CombineUrl(release.NugetName).DownloadInTempDirectory.UnzipNugetTo(dir)
  End Sub

End Class
