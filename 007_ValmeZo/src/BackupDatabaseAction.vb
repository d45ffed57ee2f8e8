' Backs up a SQL Server database to a .bak file and keeps a history log beside it that prunes
' expired backups. Invoke either hands off to ExecuteDataActions when a Data query is set, or runs
' one backup. For one backup it resolves the folder with GetBakDirectory and the file name with
' GetFilename, then executes the backup statement. SaveHistory then appends a BackupLog to
' baks.log in that folder and deletes the files of any entries that BackupLog.IsObsolete reports
' as expired. The constructor that takes a parent and a row builds a per-row copy of a parent
' action.
Imports System.IO
Imports Sydadex.Sql

<SDL("BACKUP DATABASE")> <Category("Importación y exportación")> _
Public Class BackupDatabaseAction
    Inherits EngineAction
    Implements IHasDataProperty, HiddenFeature

    ''' <summary>
    ''' This field is obsolete use ConnectionName instead
    ''' </summary>
    Public Property Connection As IDataSource
        Get
            Return Nothing
        End Get
        Set(value As IDataSource)
            Throw New SydadexException($"La propiedad '{NameOf(Connection)}' está obsoleta, use '{NameOf(ConnectionName)}' en su lugar.")
        End Set
    End Property
    Public Property ConnectionName As String
    Public Property BakDirectory As String
    Public Property TargetFilename As String
    Public Property DatabaseName As String
    ''' <summary>
    ''' Days after BackupDate until a logged backup counts as obsolete; Nothing keeps it
    ''' indefinitely.
    ''' </summary>
    Public Property Retention As Integer?
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    Sub New()

    End Sub

    ''' <summary>
    ''' Row columns override the parent's values where present. ConnectionName always comes from the
    ''' parent, and Data is left Nothing, so the copy takes the single-backup branch of Invoke.
    ''' </summary>
    Sub New(parent As BackupDatabaseAction, row As DataRow)
        DatabaseName = row.GetValueIfExistsColumn(NameOf(DatabaseName), parent.DatabaseName)
        BakDirectory = row.GetValueIfExistsColumn(NameOf(BakDirectory), parent.BakDirectory)
        TargetFilename = row.GetValueIfExistsColumn(NameOf(TargetFilename), parent.TargetFilename)
        Retention = row.GetValueIfExistsColumn(NameOf(Retention), parent.Retention)
        ConnectionName = parent.ConnectionName
        ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
        MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        Dim ds As DatasourceSqlServer = engine.GetConnectionByNameOrDefault(ConnectionName).CloneWithoutDefaultDatabase
        If Data IsNot Nothing Then
            Me.ExecuteDataActions(engine)
        Else
            ' Both the file name and the backup statement depend on DatabaseName, so it is
            ' required on this branch.
            NotExpectedException.AssertNotNullReference(DatabaseName, NameOf(DatabaseName))
            Dim targetFile As FileInfo = GetBakDirectory(ds).Combine(GetFilename)
            ' The folder must exist before the backup statement writes the file into it.
            targetFile.Directory.CreateIfNotExists()
            Dim sql As String = DatabaseName.ToIdentifier.BackupDatabaseRenreVo(targetFile)
            ds.ExecuteNonQuery(sql)
            engine.WriteText(String.Format(Language.Literals.TheBackUpHasBeenCreatedColonParameter, targetFile.Name))
            Dim log = New BackupLog(DatabaseName, targetFile)
            log.Retention = Retention
            SaveHistory(log)
        End If

    End Sub

    ''' <summary>
    ''' With DatabaseName "Sales" and no TargetFilename, the result is "Sales " followed by
    ''' ToYYYYMMDD of the current date and ".bak". Two backups on the same day therefore get the
    ''' same name.
    ''' </summary>
    Public Function GetFilename() As String
        If TargetFilename IsNot Nothing Then
            Return TargetFilename
        Else
            Return String.Format("{0} {1}.bak", DatabaseName.ToValidFilename, Date.Now.ToYYYYMMDD)
        End If
    End Function

    ''' <summary>
    ''' Precedence is an explicit BakDirectory first, then the configured default folder, and
    ''' otherwise an exception. Under the default, the path is the default folder, then the machine
    ''' name, then the instance name up to the first "#". For example, "SQL01#x" gives "SQL01", and
    ''' a name with no "#" is used whole.
    ''' </summary>
    Public Function GetBakDirectory(ds As IDataSource) As DirectoryInfo
        If BakDirectory IsNot Nothing Then
            Return BakDirectory.ToDirectoryInfo
        ElseIf Config.Common.BakDirectory Is Nothing Then
            Throw New SydadexException(Language.Literals.ThereIsNoDefaultBackupFolder)
        Else
            Dim nombre = ds.InstanceName.Split({"#"}, StringSplitOptions.None).First
            Return CombineDirectory(Config.Common.BakDirectory, ds.MachineName).CombineDirectory(nombre)
        End If
    End Function

    ''' <summary>
    ''' The log lives in the new backup's folder, so each folder keeps its own history. A null
    ''' deserialization result becomes an empty list, and the whole list is rewritten each time.
    ''' </summary>
    Public Sub SaveHistory(log As BackupLog)
        'Escribimos el log en el archivo baks.log
        Dim historyfile As FileInfo = log.BakLocation.ToFileInfo.Directory.Combine("baks.log")
        Dim list As New List(Of BackupLog)
        list.AddRange(historyfile.TrySydadexDeserialize(Of IEnumerable(Of BackupLog)).EmptyIfNull)
        list.Add(log)

        For Each old In list
            If old.IsObsolete Then
                old.BakLocation.ToFileInfo.DeleteIfExists(Nothing)
                ' Stamping DeletionDate makes IsObsolete return False on later runs, so the entry
                ' stays as a record and its file is not processed again.
                old.DeletionDate = Date.Now
            End If
        Next
        historyfile.WriteText(list.SydadexSerialize)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"BACKUP {DatabaseName}".NoTranslate
        End Get
    End Property

    <SDL("BACKUP LOG")> _
    Public Class BackupLog
        Public Sub New()
        End Sub

        Public Property DatabaseName As String
        Public Property BakLocation As String
        Public Property BackupDate As Date
        Public Property Retention As Integer?
        Public Property DeletionDate As Date?


        Public Sub New(db As String, file As FileInfo)
            DatabaseName = db
            BakLocation = file.FullName
            BackupDate = Date.Now
        End Sub

        ''' <summary>
        ''' With Retention 7, an entry becomes obsolete once more than seven days have passed since
        ''' BackupDate. With Retention 0, it is obsolete as soon as any time has passed, including
        ''' the entry just added by SaveHistory.
        ''' </summary>
        Public Function IsObsolete() As Boolean
            If Retention IsNot Nothing AndAlso DeletionDate Is Nothing Then
                Return BackupDate.AddDays(Retention.Value) < Date.Now
            Else
                Return False
            End If
        End Function

    End Class

End Class
