' Publishes the newest release of a named product into a local public folder. The release list
' comes as JSON from the audit service, and the newest entry's package is downloaded into a
' per-release backup folder. That package is copied into the target folder, older packages there
' are removed, and support files are written beside it.
Imports System
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployToLocalPublicAction
    Inherits DeployAction

    Private ReadOnly ReleaseName As String
    Private ReadOnly PublicDirectory As DirectoryInfo

    Public Sub New(releaseName As String)
        Me.New(releaseName, SydadexDirectories.LocalPublicDirectory)
    End Sub

    Public Sub New(releaseName As String, publicDirectory As DirectoryInfo)

        Me.ReleaseName = releaseName
        Me.PublicDirectory = publicDirectory

    End Sub

    Public ReadOnly Property TargetDirectory As DirectoryInfo
        Get

            ' The release name becomes a subfolder, so release "app" under public folder P targets
            ' P\app.
            Return PublicDirectory.CombineDirectory(ReleaseName)

        End Get
    End Property

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)

        If SydadexDirectories.SquirrelBaks Is Nothing Then Throw New NotExpectedException

        Dim version = GetLastVersionFromDatabase(ReleaseName)

        If version Is Nothing Then Throw New NullReferenceException(NameOf(version))
        ' Both checks throw a named exception before UpdateLocation and FileName are combined into
        ' the package URL.
        If version.UpdateLocation Is Nothing Then Throw New NullReferenceException(NameOf(version.UpdateLocation))

        Dim ZipUrl = version.UpdateLocation.ToUri.CombineUrl(version.FileName)

        Dim BakDirectory = SydadexDirectories.SquirrelBaks.CombineDirectory(ReleaseName)

        Dim ZipBackup = ZipUrl.DownloadIfNotExistsTo(BakDirectory, Nothing)
        Dim localCopy = ZipBackup.CopyIfNotExistsTo(TargetDirectory)

        ' Keeps only the package just copied: every other .nupkg in the target folder is deleted.
        TargetDirectory.GetFiles("*.nupkg").Exclude(localCopy).DeleteAll

        AutomaticUpdates.SaveSupportFiles(version, TargetDirectory)

    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return "Public directory: " & TargetDirectory.FullName
        End Get
    End Property

    Public Shared Function GetLastVersionFromDatabase(releaseName As String) As ReleaseItem

        Dim list As IEnumerable(Of ReleaseItem) = Uris.AuditService.CombineUrl($"releases/{releaseName}").TryDownloadJson(Of IEnumerable(Of ReleaseItem))

        ' A Nothing list is treated as empty and yields Nothing. Otherwise the item with the
        ' latest StartDate wins, and entries without a StartDate sort last in this descending
        ' order.
        Return list.EmptyIfNull.OrderByDescending(Of Date?)(Function(v) v.StartDate).FirstOrDefault

    End Function

End Class
