' Decides whether the running release should update itself and installs a release package. The
' usual order is DownloadNugetToTempDirectory, which fetches the package into a per-release temp
' folder and records the release item in last.json, then UnzipNuget. UnzipNuget expands the
' package into an app directory under the install root, writes a readme there and prunes older
' installed versions. UpdateNow and the expiry properties compare the entry assembly's dates with
' now.
Imports Sydadex.Sql

Public MustInherit Class AutomaticUpdates
    Implements IStatic

    Public Shared ReadOnly Property AutoUpdate As Boolean
        Get

            ' All three must hold: updates enabled in config, the entry assembly reports a
            ' Squirrel release, and expiry checks are not skipped.
            Return Config.Common.AutoUpdate AndAlso EntryAssembly.IsSquirrelRelease AndAlso Not EntryAssembly.SkipExpirationCheck

        End Get
    End Property

    Public Shared ReadOnly Property ReleaseName As String
        Get

            ' Falls back to the assembly name when no release name is set.
            Return If(EntryAssembly.ReleaseName, EntryAssembly.Name)

        End Get
    End Property

    Public Shared Function TryGetLastReleaseItem(Optional releaseName As String = Nothing) As ReleaseItem

        If releaseName Is Nothing Then

            releaseName = AutomaticUpdates.ReleaseName

        End If

        Return UpdatesWeb.GetLastReleaseItem(releaseName)

    End Function

    Public Shared Sub DownloadAndUnzipNuget(releaseItem As ReleaseItem)

        UnzipNuget(DownloadNugetToTempDirectory(releaseItem, Nothing), releaseItem, Nothing)

    End Sub

    Public Shared Function UnzipNuget(nupkg As System.IO.FileInfo, releaseItem As ReleaseItem, Optional progress As DownloadProgress = Nothing) As System.IO.DirectoryInfo

        Dim version = releaseItem.Version.TryToVersion()
        ' The directory name is "app-" plus the parsed version passed through Version3, so
        ' reinstalling the same version writes into the same directory.
        Dim targetDirectory = SydadexDirectories.SquirrelRoot.CombineDirectory($"app-{version.Version3()}".NoTranslate())

        nupkg.UnzipNugetTo(targetDirectory, progress)

        targetDirectory.Combine("readme.txt").WriteText(Readme)

        DeleteOldInstalledVersions()

        Return targetDirectory

    End Function

    Public Shared Sub DeleteOldInstalledVersions()

        ' Sorts installed directories by version, newest first, keeps the first six and deletes
        ' the rest; with nine directories the three oldest go.
        For Each directory In EntryAssembly.ApplicationDirectories.OrderByDescending(
        Function(d)

                Return d.TryToVersion()

            End Function).Skip(6).ToList()

            directory.TryDelete()

            ' The log line is written only when the directory is actually gone after the delete
            ' attempt.
            If directory.ExistsNow = False Then

                SessionInformation.Add($"Directorio eliminado ({directory.FullName})")

            End If

        Next

    End Sub


    Public Shared Function DownloadNugetToTempDirectory(releaseItem As ReleaseItem, Optional progress As DownloadProgress = Nothing) As System.IO.FileInfo

        Dim nugetFileUri As Uri = New NugetUrl(releaseItem.ReleaseName).Url.CombineUrl(releaseItem.FileName)

        Dim targetDirectory As System.IO.DirectoryInfo = SydadexDirectories.TempDirectory.CombineDirectory($"UPDATES\{releaseItem.ReleaseName}".NoTranslate())

        ' Downloads only when the file is not already present, so a package left from an earlier
        ' run is reused.
        nugetFileUri.DownloadIfNotExistsTo(targetDirectory, progress)

        Dim targetFile = targetDirectory.Combine(releaseItem.FileName)

        ' Fails with the expected path when no file with the release file name ended up in the
        ' folder.
        If targetFile.Exists = False Then

            Throw New System.IO.FileNotFoundException(targetFile.FullName)

        End If

        If progress IsNot Nothing Then

            progress.WriteLog(String.Format(Language.Literals.CreatedParameter, targetFile.FullName.EntrecomillaDoble()))

        End If

        targetDirectory.Combine("last.json").WriteText(releaseItem.JsonSerialize())

        Return targetFile

    End Function

    Public Shared ReadOnly Property UpdateNow As Boolean
        Get

            If EntryAssembly.ImmediateUpdate Then

                Return True

            End If

            ' The immediate-update flag wins; otherwise an expired version or one published more
            ' than 30 days ago, e.g. 31 days, triggers an update.
            Return CurrentVersionIsExpired OrElse EntryAssembly.PublicationDate.DaysAgo() > 30

        End Get

    End Property

    Public Shared ReadOnly Property CurrentVersionIsExpired As Boolean
        Get

            If EntryAssembly.SkipExpirationCheck Then Return False

            Return EntryAssembly.VersionExpirationDate < Date.Now
        End Get
    End Property

    Public Shared ReadOnly Property CurrentVersionIsAlmostExpired As Boolean
        Get
            ' Does not look at the skip flag; fewer than 45 days left, e.g. 44, counts as almost
            ' expired.
            Return EntryAssembly.VersionExpirationDate.DaysPending() < 45
        End Get
    End Property

    Public Shared ReadOnly Property Readme As String
        Get

            Dim b As New System.Text.StringBuilder

            b.AppendTitleLine(Language.Literals.InformationAboutTheUpdatesAllUpperCase)

            b.AppendLine()

            b.AppendParagraph(String.Format(Language.Literals.ParameterWillBeUpdatedAutomaticallyWhenNeedIt, EntryAssembly.File.NameWithoutExtension))

            b.AppendParagraph(Language.Literals.IfTheAutomaticUpdatesDoNotWorkYouCanDownloadTheLatestVersionFromTheManufacturersWebsite)

            Return b.ToString

        End Get
    End Property

    Protected Sub New()

    End Sub

End Class
