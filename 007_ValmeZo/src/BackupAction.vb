' BackupAction picks the databases of a connection whose names match a wildcard pattern and makes
' one BackupDatabaseLegacyAction per match, then runs them after writing a summary. Each
' per-database action writes a .bak file named from the database and the current date into the
' resolved output directory. It can then zip that file and remove the .bak before purging old
' backups. For purging, the action probes the last 1000 days for existing files, and
' RotationDefinition decides which of those dates survive. Output directory, connection and zip
' setting all live on the parent BackupAction, which every child reads.
Imports Sydadex.Sql
Imports System.IO
Imports System.Runtime.CompilerServices
''' <summary>
''' Acción para generar backups de una instancia SQL Server
''' </summary>
<SDL("BACKUP")>
<Category("Sql Server")>
Public Class BackupAction : Inherits EngineAction : Implements HiddenFeature

    <Obsolete("HEMOS DE ELIMINAR ESTA PROPIEDAD")>
    Public Property Connection As IDataSource
    Public Property ConnectionName As String
    Public Property DatabasePattern As String = "*"
    Public Property ZipFiles As Boolean = True

    Public Property Rotation As RotationDefinition
    ''' <summary>
    ''' Uses Connection, with the connection found by ConnectionName as the IfIsNull alternative;
    ''' that lookup is evaluated on every read.
    ''' </summary>
    Public ReadOnly Property ActualConnection(engine As EngineContext) As IDataSource
        Get
            Return Connection.IfIsNull(engine.GetConnectionByName(ConnectionName))
        End Get
    End Property

    Public Property BakDirectory As DirectoryInfo

    ''' <summary>
    ''' With OutDirectory unset, machine "SRV1" and instance "SQL01#A", the result is the bak
    ''' directory, then SRV1, then SQL01. Split("#").First keeps the whole name when there is no
    ''' '#'.
    ''' </summary>
    Public Function ActualOutputDirectory(engine As EngineContext) As DirectoryInfo
        If OutDirectory Is Nothing Then
            Dim con = ActualConnection(engine)
            Dim instance As String = con.InstanceName().Split("#").First
            Return BakDirectory.IfIsNull(Config.Common.BakDirectory).CombineDirectory(con.MachineName).CombineDirectory(instance)
        Else
            Return OutDirectory
        End If
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The directory is resolved again on each call, and this check throws before any output or
        ' sub-action runs.
        If ActualOutputDirectory(engine) Is Nothing Then Throw New QueryException(Language.Literals.BakDirectoryNotSpecified, Nothing)

        engine.WriteText($"{Language.Literals.BackupStartsAtColon} {ActualOutputDirectory(engine).FullName}")
        engine.WriteText($"{Language.Literals.ServerNameColon} {Me.ActualConnection(engine).ServerName}")
        engine.WriteText($"{Language.Literals.DataBasePatternBetweenParenthesesColon} {DatabasePattern}")
        ' The database list is a lazy query over the connection, so it is enumerated again here
        ' and in CreateActions.
        engine.WriteText($"{Language.Literals.DatabaseColon} {String.Join(", ", Databases)}")
        engine.WriteText($"{Language.Literals.RotationSchemeColon} {Rotation?.CronoSerialize.EnUnaLinea}")
        ' Each sub-action is cast to BackupDatabaseLegacyAction, so any other kind of sub-action
        ' fails the loop.
        For Each a As BackupDatabaseLegacyAction In SubActions()
            a.Execute(engine)
        Next
    End Sub

    ''' <summary>
    ''' Filters the database names of Connection itself, not ActualConnection, by DatabasePattern,
    ''' whose default "*" is meant to match all names.
    ''' </summary>
    Friend Function Databases() As IEnumerable(Of String)
        Return Me.Connection.Databases.Where(Function(db) db.MatchWildCards(Me.DatabasePattern))
    End Function

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return Databases().Select(Function(db) New BackupDatabaseLegacyAction(Me, db)).ToList
    End Function

    ''' <summary>
    ''' Excluded from serialization; when set, it replaces the machine/instance path entirely.
    ''' </summary>
    <NoSerialize>
    Public Property OutDirectory As DirectoryInfo

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            ' Falls back to the base text if reading the server name throws, for example when
            ' Connection is Nothing.
            Try
                Return String.Format(Language.Literals.ServerBackupParameterBetweenParentheses, Me.Connection.ServerName)
            Catch ex As Exception
                Return MyBase.ToString
            End Try
        End Get
    End Property
End Class

Public Class BackupDatabaseLegacyAction : Inherits EngineAction

    Private ReadOnly DatabaseName As String
    Private ReadOnly BackupAction As BackupAction

    Public Sub New(backup As BackupAction, db As String)
        Me.BackupAction = backup
        Me.DatabaseName = db
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' One timestamp feeds both the bak and zip names, so both resolve to the same dated file
        ' name.
        Dim dt As DateTime = DateTime.Now
        Dim bakFilename As FileInfo = GetBakFilename(dt, engine)
        Backup(bakFilename, engine)
        If Me.BackupAction.ZipFiles Then
            Dim zipFilename As FileInfo = GetZipFilename(dt, engine)
            ' A zip of the same name from an earlier run is removed first. The bak is deleted only
            ' after ZipTo returns. The variable is then reassigned so the message names the zip.
            zipFilename.DeleteIfExists(Nothing)
            bakFilename.ZipTo(zipFilename, engine)
            bakFilename.Delete()
            bakFilename = zipFilename
            engine.WriteText(String.Format(Language.Literals.TheBackupHasBeenCompressedColonParameter, bakFilename.Name))
        End If
        ' Purging runs after the new backup exists, so today's file counts as one of the newest
        ' dailies.
        Purgue(engine)
    End Sub

    Public Sub Backup(output As FileInfo, engine As EngineContext)
        output.Directory.CreateIfNotExists()
        Dim cmd As String = DatabaseName.ToIdentifier.BackupDatabaseRenreVo(output)

        ExecuteNonQuery(Me.BackupAction.Connection, cmd, engine)

        Logger.WriteLine(String.Format(Language.Literals.TheBackUpHasBeenCreatedColonParameter, output.Name))
    End Sub

    Public Sub Purgue(jobengine As EngineContext)
        If BackupAction.Rotation Is Nothing Then
            Logger?.WriteLine(Language.Literals.RotationSchemeNotDefined)
            Return
        End If

        ' Each call to DatesToPurgue re-probes up to 1000 candidate files, so this check and the
        ' loop both do that work.
        If DatesToPurgue(jobengine).Count = 0 Then
            Logger?.WriteLine(Language.Literals.ThereAreNoOldBackupsPendingToDelete)
            Return
        End If

        For Each d As Date In DatesToPurgue(jobengine)
            Dim backupFile As FileInfo = GetFilename(d, jobengine)
            backupFile.DeleteIfExists(Nothing)
            Logger?.WriteLine(String.Format(Language.Literals.OldBackupDeletedColonParameter, backupFile.Name))
        Next
    End Sub

    Public Function DatesToPurgue(engine As EngineContext) As IEnumerable(Of Date)
        If BackupAction.Rotation Is Nothing Then Return New Date() {}

        Return BackupAction.Rotation.GetDatesToPurge(ExistingBackups(engine))
    End Function

    Public Function GetFilename(d As DateTime, extension As String, engine As EngineContext) As FileInfo
        Return GetFilename(BackupAction.ActualOutputDirectory(engine), DatabaseName, d, extension)
    End Function

    Public Shared Function GetFilename(dir As DirectoryInfo, db As String, bakDate As DateTime, extension As String) As FileInfo
        Dim bakFileName As String = db.ToValidFilenameWithDate(bakDate, extension)
        Return dir.Combine(bakFileName)
    End Function

    Public Function GetBakFilename(d As DateTime, engine As EngineContext) As FileInfo
        Return GetFilename(d, "bak", engine)
    End Function

    Public Function GetZipFilename(d As Date, engine As EngineContext) As FileInfo
        Return GetFilename(d, "zip", engine)
    End Function

    ''' <summary>
    ''' Purging and probing look only for the extension the current ZipFiles value selects, so files
    ''' with the other extension are never found or deleted.
    ''' </summary>
    Public Function GetFilename(d As DateTime, engine As EngineContext) As FileInfo
        If BackupAction.ZipFiles Then
            Return GetZipFilename(d, engine)
        Else
            Return GetBakFilename(d, engine)
        End If
    End Function


    Public Function ExistingBackups(engine As EngineContext) As IEnumerable(Of DateTime)
        ' Candidates are midnight values of Today minus 0 to 999 days. Only dates whose file
        ' exists are kept, newest first. Older files are never seen.
        Return Enumerable.Range(0, 1000).Select(Function(i) DateTime.Today.AddDays(-i)).ToList.Where(Function(d) GetFilename(d, engine).Exists).Select(Function(d) d)
    End Function

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return String.Format(Language.Literals.DatabaseParameter, DatabaseName)
        End Get
    End Property

End Class

<SDL("ROTATION")>
Public Class RotationDefinition
    ''' <summary>
    ''' With the defaults, only the 10 newest backups survive and no weekly or monthly ones are
    ''' kept.
    ''' </summary>
    Public Property Daily As Integer = 10
    Public Property Weekly As Integer = 0
    Public Property Monthly As Integer = 0

    ''' <summary>
    ''' Weekly keeps Sundays and Monthly keeps the first day of the month; neither can be set from
    ''' outside.
    ''' </summary>
    ReadOnly KeepDayOfWeek As DayOfWeek = DayOfWeek.Sunday
    ReadOnly KeepDayNumber As Integer = 1

    Public Sub New()

    End Sub

    Public Sub New(days As Integer)
        Daily = days
        Weekly = 0
        Monthly = 0
    End Sub

    ''' <summary>
    ''' With backups for days 1 to 20 of a month, Daily=10 keeps days 11 to 20 and Monthly=1 adds
    ''' day 1. Distinct merges dates picked by more than one rule, and a count of 0 adds nothing.
    ''' </summary>
    Friend Function GetDatesToKeep(allDates As IEnumerable(Of Date)) As IEnumerable(Of Date)
        Dim r As New List(Of Date)
        r.AddRange(allDates.OrderByDescending(Function(d) d).Take(Daily).ToList)
        r.AddRange(allDates.Where(Function(d) d.DayOfWeek = KeepDayOfWeek).OrderByDescending(Function(d) d).Take(Weekly).ToList)
        r.AddRange(allDates.Where(Function(d) d.Day = KeepDayNumber).OrderByDescending(Function(d) d).Take(Monthly).ToList)
        Return r.Distinct.OrderByDescending(Function(d) d).ToList
    End Function

    ''' <summary>
    ''' Everything not kept is returned oldest first. Except also drops duplicate dates, so each
    ''' file is deleted at most once.
    ''' </summary>
    Friend Function GetDatesToPurge(allDates As IEnumerable(Of Date)) As IEnumerable(Of Date)
        Return allDates.Except(GetDatesToKeep(allDates)).OrderBy(Function(d) d).Select(Function(d) d).ToList
    End Function

End Class
