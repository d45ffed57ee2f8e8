' Decides whether the application should update, and performs the download-and-install steps
' against the update server and the audit service. The latest version number comes from the
' release's last.txt and is cached in a shared field. The latest release record comes from the
' audit service. DownloadNugetToTempDirectory stores the package under TEMP\UPDATES\<release> with
' its RELEASES, last.json and last.txt support files. UnzipNuget then expands it into an app-x.y.z
' folder under the Squirrel root. TryExecuteUpdateExe instead runs Update.exe with a --update
' argument built from the same release URL.
Imports System.IO
Imports System.Text
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class AutomaticUpdates
    Implements IStatic

    Public Shared ReadOnly Property AutoUpdate As Boolean
        Get
            ' Both the configuration switch and a Squirrel-installed entry assembly are required.
            Return Config.Common.AutoUpdate AndAlso EntryAssembly.IsSquirrelRelease
        End Get
    End Property

    Public Shared ReadOnly Property ReleaseName As String
        Get
            Return CommonResources.UpdateInfo.ReleaseName
        End Get
    End Property

    Public Shared Function ExistsUpdate() As Boolean
        Return ExistsUpdate(LastVersionAvailable, EntryAssembly.CurrentVersion)
    End Function

    Public Shared Function ExistsUpdate(lastVersion As Version, currentVersion As Version)
        If lastVersion Is Nothing Or currentVersion Is Nothing Then Return Nothing
        Return lastVersion.IsGreaterThan(currentVersion)
    End Function

    Private Shared _LastVersionAvailable As Version

    Public Shared ReadOnly Property LastVersionAvailable As Version
        Get
            ' A Nothing result is not cached, so a failed lookup is retried on the next read.
            If _LastVersionAvailable Is Nothing Then _LastVersionAvailable = GetLastVersionAvailable(ReleaseName)
            Return _LastVersionAvailable
        End Get
    End Property

    Public Shared Function TryGetLastVersion(releaseName As String) As ReleaseItem
        ' A failed download becomes an empty sequence, so the result is Nothing rather than an
        ' exception; otherwise the item with the latest StartDate wins.
        Return Uris.AuditService.
            CombineUrl($"releases/{releaseName}").
            TryDownloadJson(Of IEnumerable(Of ReleaseItem)).
            EmptyIfNull.
            OrderByDescending(Function(v) v.StartDate).
            FirstOrDefault
    End Function

    Public Shared Function GetLastVersionAvailable(releaseName As String) As Version
        Dim release As String = $"{releaseName}/last.txt"
        ' The random suffix makes each request URL different.
        Dim value = Uris.UpdateBase.CombineUrl($"{release}?{Maths.RandomPassword(16)}").TryDownloadString
        Return value.TryToVersion
    End Function

    Public Shared Sub DownloadAndUnzipNuget(version As Version)
        UnzipNuget(DownloadNugetToTempDirectory(), version)
    End Sub

    Public Shared Function DownloadNugetToTempDirectory(Optional progress As DownloadProgress = Nothing) As FileInfo
        Return DownloadNugetToTempDirectory(ReleaseName, progress)
    End Function

    Public Shared Function UnzipNuget(nupkg As FileInfo, version As Version, Optional progress As DownloadProgress = Nothing) As DirectoryInfo

        Dim dir As DirectoryInfo = SydadexDirectories.SquirrelRoot.CombineDirectory($"app-{version.ToString(3)}")
        nupkg.UnzipNugetTo(dir, progress)

        dir.Combine("readme.txt").WriteText(Readme)

        Return dir

    End Function

    Public Shared Function DownloadNugetToTempDirectory(releaseName As String, Optional progress As DownloadProgress = Nothing) As FileInfo
        Dim releaseVersion = TryGetLastVersion(releaseName)
        ' No release record means there is nothing to download, so the caller gets an exception
        ' instead of a Nothing file.
        If releaseVersion Is Nothing Then Throw New NullReferenceException(NameOf(releaseVersion))
        Return DownloadNugetToTempDirectory(releaseVersion, progress)
    End Function

    Public Shared Function DownloadNugetToTempDirectory(releaseVersion As ReleaseItem, Optional progress As DownloadProgress = Nothing) As FileInfo
        ' Example: ReleaseName "stable" and FileName "a.nupkg" download to
        ' TEMP\UPDATES\stable\a.nupkg.
        Dim downloadUri = Uris.UpdateBase.CombineUrl($"{releaseVersion.ReleaseName}/{releaseVersion.FileName}")
        Dim updatesDir = SydadexDirectories.TempDirectory.CombineDirectory("UPDATES")
        Dim targetDir = SydadexDirectories.TempDirectory.CombineDirectory($"UPDATES\{releaseVersion.ReleaseName}")
        ' Rejects a release name that resolves outside UPDATES, for example "..\x", which resolves
        ' to TEMP\x.
        EnsureInsideDirectory(updatesDir, targetDir.FullName)
        Dim file = targetDir.Combine(releaseVersion.FileName)
        EnsureInsideDirectory(targetDir, file.FullName)
        downloadUri.DownloadIfNotExistsTo(targetDir, progress)
        ' The download call does not report success here, so the file's presence is the check.
        If Not file.Exists Then Throw New IO.FileNotFoundException(file.FullName)
        If progress IsNot Nothing Then progress.WriteLog(String.Format(Language.Literals.CreatedParameter, file.FullName.EntrecomillaDoble))
        SaveSupportFiles(releaseVersion, targetDir)
        Return file
    End Function

    ''' <summary>
    ''' Trailing separators are trimmed so "C:\a\" equals "C:\a". The separator appended before
    ''' StartsWith stops "C:\ab" from counting as inside "C:\a". The comparison ignores case. Any
    ''' other path raises IOException.
    ''' </summary>
    Private Shared Sub EnsureInsideDirectory(baseDir As DirectoryInfo, path As String)
        Dim separators = {IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar}
        Dim basePath = IO.Path.GetFullPath(baseDir.FullName).TrimEnd(separators)
        Dim fullPath = IO.Path.GetFullPath(path).TrimEnd(separators)
        If String.Equals(fullPath, basePath, StringComparison.OrdinalIgnoreCase) Then Return
        If fullPath.StartsWith(basePath & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then Return
        Throw New IO.IOException(path)
    End Sub

    Public Shared Function SaveSupportFiles(releaseVersion As ReleaseItem, targetDir As IO.DirectoryInfo) As IO.DirectoryInfo

        ' Writes the files that sit beside the package: RELEASES holds the single hash-name-length
        ' line, last.json the full record, and last.txt the version text.
        targetDir.Combine("RELEASES").WriteText(releaseVersion.SquirrelLine)
        targetDir.Combine("last.json").WriteText(ExtensionesDeObject_Common.JsonSerialize(releaseVersion))
        targetDir.Combine("last.txt").WriteText(releaseVersion.Version)

        Return targetDir

    End Function

    Public Shared ReadOnly Property ImmediateUpdate As Boolean
        Get
            ' Checks run in order and the first true one wins. For example, a build published 31
            ' days ago returns true at the 30-day test even without the flag or an expired
            ' version.
            If CommonResources.UpdateInfo.ImmediateUpdate Then Return True
            If CurrentVersionIsExpired Then Return True
            If Date.Now.Subtract(CommonResources.UpdateInfo.PublicationDate).TotalDays > 30 Then Return True
            If Device.IsShiftKeyDown Then Return True
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property CurrentVersionIsExpired As Boolean
        Get
            Return EntryAssembly.VersionExpirationDate < Date.Now
        End Get
    End Property

    Public Shared ReadOnly Property CurrentVersionIsAlmostExpired As Boolean
        Get
            Return EntryAssembly.VersionExpirationDate.DaysPending < 45
        End Get
    End Property

    Public Shared Sub TryExecuteUpdateExe(progress As NugetDownloadProgress)
        Dim file As FileInfo = Files.UpdateExe
        ' Without Update.exe the method only records a message and starts nothing.
        If file Is Nothing Then
            SessionInformation.Add(Language.Literals.TheUpdateHasNotBeenExecutedBecauseTheCurrentInstallationIsNotCorrectDotCheckIfTheUpdateExeFileExists)
        Else
            SessionInformation.Add(String.Format(Language.Literals.UpdatingColonParameterParameter, file.FullName, UpdateArgument))
            Try
                ' Refreshes the readme beside Update.exe before launching it.
                file.Directory.Combine("readme.txt").WriteText(Readme)
                file.Start(UpdateArgument, progress)
            Catch ex As Exception
                ' Errors go to the progress log when one is given and to ExcepcionSilenciosa; they
                ' are not rethrown here.
                If progress IsNot Nothing Then progress.WriteLog(ex.FullMessage)
                ex.ExcepcionSilenciosa()
            End Try
        End If
    End Sub

    Public Shared ReadOnly Property Readme As String
        Get
            Dim sb As New StringBuilder
            sb.AppendTitleLine(Language.Literals.InformationAboutTheUpdatesAllUpperCase)
            sb.AppendLine()
            sb.AppendParagraph(
                String.Format(Language.Literals.ParameterWillBeUpdatedAutomaticallyWhenNeedIt, EntryAssembly.[File].NameWithoutExtension)
            )
            sb.AppendParagraph(Language.Literals.IfAutomaticUpdatesNotWorkYouCanFindInformationInTheFileSquirrelSetupLogBetweenQuotes)
            sb.AppendParagraph(Language.Literals.YouCanAlsoTryToUpdateTheProgramByRunningTheFollowingCommandColon)
            ' When Update.exe is missing, the "?." leaves only the argument on this line.
            sb.AppendParagraph($"{Files.UpdateExe?.FullName.EntrecomillaDoble} {UpdateArgument}")
            Return sb.ToString
        End Get
    End Property

    Private Shared ReadOnly Property UpdateArgument As String
        Get
            ' If UpdateBase combined with the release name gives U, the argument is "--update=U".
            Dim uriUpdate = Uris.UpdateBase.CombineUrl(ReleaseName)
            Return $"--update={uriUpdate}"
        End Get
    End Property

End Class
