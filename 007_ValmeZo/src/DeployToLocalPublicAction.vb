' Publishes release metadata taken from the audit database as JSON files into a local public
' directory, with one subfolder per release name.
Imports System.IO
Imports Sydadex.Sql

Public Class DeployToLocalPublicAction : Inherits DeployAction
    Private ReadOnly ReleaseName As String
    Private ReadOnly PublicDirectory As DirectoryInfo
    Public Sub New(releaseName As String, publicDirectory As DirectoryInfo)
        Me.ReleaseName = releaseName
        Me.PublicDirectory = publicDirectory
    End Sub

    Public ReadOnly Property TargetDirectory As DirectoryInfo
        Get
            Return PublicDirectory.CombineDirectory(ReleaseName)
        End Get
    End Property

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)

        ' All three preconditions are checked before any directory is created or any file is
        ' written, so a failing check leaves the public directory unchanged.
        If SydadexDirectories.SquirrelBaks Is Nothing Then Throw New NotExpectedException()
        Dim releaseItem As ReleaseItem = Audit.GetLastReleaseItemFromDatabase(ReleaseName)
        If releaseItem Is Nothing Then Throw New NullReferenceException("releaseItem")
        If releaseItem.UpdateLocation Is Nothing Then Throw New NullReferenceException("UpdateLocation")

        TargetDirectory.CreateIfNotExists()
        PublicDirectory.CreateIfNotExists()
        ' The root last.json holds the result of GetAllProductVersionFromDatabase. The release
        ' subfolder gets its own last.json with the latest release item and a history.json with
        ' that release's history.
        PublicDirectory.Combine("last.json").WriteText(Audit.GetAllProductVersionFromDatabase.JsonSerialize)
        TargetDirectory.Combine("last.json").WriteText(releaseItem.JsonSerialize)
        TargetDirectory.Combine("history.json").WriteText(Audit.GetHistoryFromDatabase(ReleaseName).JsonSerialize)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return "Public directory: {0}".ToFormatDotNet(TargetDirectory.FullName).NoTranslate
        End Get
    End Property
End Class
