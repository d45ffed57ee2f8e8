' Restores a SQL Server database from a .bak file, replacing the target database. When Data is
' set, Invoke hands the rows to ExecuteDataActions, and the row constructor builds one child
' action per row. Otherwise CreateActions yields up to two sub-actions: a download to a local path
' when the backup is not already a local file, then ExecuteRestore. ExecuteRestore creates the
' database if it is missing and builds the RESTORE command. That command uses MOVE clauses whose
' logical names are read from the backup with RESTORE FILELISTONLY. It then disconnects other
' sessions and runs the command.
Imports Sydadex.Sql

''' <summary>
''' <see cref="EngineAction">Engine action</see> intended to execute a <see cref="RestoreStatement">RESTORE DATABASE WITH REPLACE statement</see>.
''' </summary>
<SDL("RESTORE DATABASE WITH REPLACE"), Category("Sql Server")>
Public Class RestoreDatabaseWithReplaceAction
    Inherits EngineAction
    Implements IHasDataProperty, HiddenFeature

    ''' <summary>
    ''' Location of the backup file that will be restored.
    ''' </summary>
    Public Property BakLocation As String
    ''' <summary>
    ''' Obsoleted. Use <see cref="TargetConnectionName"/> instead.
    ''' <para/>
    ''' Target connection (server, instance) used to execute the RESTORE DATABASE WITH REPLACE command.
    ''' </summary>
    <Obsolete("HEOMS DE ELIMINAR ESTA PROPIEDAD")> Public Property TargetConnection As IDataSource
    ''' <summary>
    ''' Target connection name (server, instance) used to execute the RESTORE DATABASE WITH REPLACE command.
    ''' </summary>
    Public Property TargetConnectionName As String
    ''' <summary>
    ''' Target database name that will be replace.
    ''' </summary>
    Public Property DatabaseName As String
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    Sub New()
    End Sub
    ''' <summary>
    ''' Connection settings always come from the parent. The other four values are read from the
    ''' row's columns when they exist, with the parent's values as fallback. Data is not copied, so
    ''' the child takes the single-restore path in Invoke.
    ''' </summary>
    Sub New(parent As RestoreDatabaseWithReplaceAction, row As DataRow)
        _TargetConnection = parent._TargetConnection
        Me.TargetConnectionName = parent.TargetConnectionName
        Me.BakLocation = row.GetValueIfExistsColumn(Of String)("BakLocation", parent.BakLocation)
        Me.DatabaseName = row.GetValueIfExistsColumn(Of String)("DatabaseName", parent.DatabaseName)
        Me.ParallelExecution = row.GetValueIfExistsColumn(Of Boolean)("ParallelExecution", parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(Of Integer)("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' With Data set, CreateActions yields nothing, so the checks and sub-actions below apply
        ' only to a single restore.
        If Me.Data IsNot Nothing Then
            Me.ExecuteDataActions(engine)
            Exit Sub
        End If

        NotExpectedException.AssertIsNotNull(Me.BakLocation, NameOf(Me.BakLocation))
        NotExpectedException.Assert(Me.DatabaseName IsNot Nothing, NameOf(Me.DatabaseName))

        Me.SubActions().Execute(engine)
    End Sub

    Sub DownloadFile(engine As EngineContext)
        ' The copy goes to LocalFile. For example, DatabaseName "Sales" gives Sales.bak in the
        ' RESTORES folder under the Bak directory.
        Me.BakLocation.ToFileLocation().CopyToFile(Me.LocalFile())
    End Sub

    Sub ExecuteRestore(engine As EngineContext)
        Dim targetDatabase = Me.DatabaseName
        ' The server connection is cloned without a default database. LogicalName asserts that
        ' serverConnection.DatabaseName is Nothing before running RESTORE FILELISTONLY.
        Dim server = (Me.TargetConnection.IfIsNull(engine.GetConnectionByNameOrDefault(Me.TargetConnectionName))).CloneWithoutDefaultDatabase
        If Not server.ExistsDatabase(targetDatabase) Then
            server.CreateDatabase(targetDatabase, engine)
        End If

        ' The command is built while sessions are still connected, because building it runs the
        ' FILELISTONLY queries against the server.
        Dim command = Me.GetRestoreRenreVoCommand(server)
        Logger.WriteLine(command)

        ' SQL Server cannot restore a database that other sessions are using, so they are
        ' disconnected just before the restore runs.
        server.DisconnectEveryoneFromDatabase(targetDatabase, engine)

        Logger.WriteLine(Language.Literals.RestoringDatabase)
        ExecuteNonQuery(server, command, engine)
        Logger.WriteLine(Language.Literals.DatabaseRestorationHasBeenCompleted)
    End Sub

    Function GetRestoreRenreVoCommand(serverConnection As IDataSource) As SqlString
        Dim local = Me.LocalFile
        Dim databaseName = Me.DatabaseName
        ' This clone is used only to read the target's name and data and log file locations.
        ' serverConnection itself is passed on without a default database.
        Dim db = CType(serverConnection.CloneWithDefaultDatabase(databaseName), DatasourceSqlServer)
        NotExpectedException.Assert(db.DatabaseName IsNot Nothing, "Problema imprevisto.")

        Dim command As New Text.StringBuilder
        ' Single quotes in paths are doubled for the SQL literal. For example, O'Brien.bak becomes
        ' O''Brien.bak.
        command.AppendLine($"RESTORE DATABASE {db.DatabaseName.Encorcheta} FROM DISK='{local.FullName.Replace("'", "''")}'")
        command.AppendLine("WITH")
        command.AppendLine("REPLACE,".Tabulado)
        command.AppendLine("STATS=10,".Tabulado)
        ' The MOVE clauses place the restored data and log files at the target's own locations
        ' instead of the paths recorded in the backup.
        command.AppendLine($"MOVE '{Me.DataLogicalName(local, serverConnection).Replace("'", "''")}' TO '{db.DataFileLocation.FullName.Replace("'", "''")}',".Tabulado.NoTranslate)
        command.Append($"MOVE '{Me.LogLogicalName(local, serverConnection).Replace("'", "''")}' TO '{db.LogFileLocation.FullName.Replace("'", "''")}'".Tabulado.NoTranslate)
        Return $"SQL `{command}`"
    End Function

    ''' <summary>
    ''' Obtiene el nombre lógico del archivo de datos de la base a restaurar contenida en <paramref name="bak"/>.
    ''' </summary>
    Friend Function DataLogicalName(bak As IO.FileInfo, serverConnection As IDataSource) As String
        Return LogicalName("D", bak, serverConnection)
    End Function
    ''' <summary>
    ''' Obtiene el nombre lógico del archivo de log de la base a restaurar contenida en <paramref name="bak"/>.
    ''' </summary>
    Friend Function LogLogicalName(bak As IO.FileInfo, serverConnection As IDataSource) As String
        Return LogicalName("L", bak, serverConnection)
    End Function

    Private Function LogicalName(type As String, bak As IO.FileInfo, serverConnection As DatasourceSqlServer) As String
        NotExpectedException.Assert(serverConnection IsNot Nothing, "Problema imprevisto.")
        NotExpectedException.Assert(serverConnection.DatabaseName Is Nothing, "Problema imprevisto.")
        ' FILELISTONLY returns one row per file in the backup, and its Type column is D for data
        ' files and L for log files.
        Dim restoreFileListOnly = $"RESTORE FILELISTONLY FROM DISK='{bak.FullName.Replace("'", "''")}'"
        Dim sqlCommand = $"SQL `{restoreFileListOnly}`"
        Dim files = serverConnection.ExecuteQuery(sqlCommand).Rows.Cast(Of Object).Select(Function(dr) CType(dr, DataRow)).Where(Function(dr) CType(dr("Type"), String) = type)

        ' Only the first matching row's LogicalName is used, so a backup with several data files
        ' contributes just its first one.
        Return CType(files.Select(Function(dr) dr("LogicalName")).FirstOrDefault, String)
    End Function

    Function LocalFile() As IO.FileInfo
        If Me.IsLocalFile Then
            Return Me.BakLocation.ToFileLocation.Cast(Of FileInfoLocation).File
        Else
            Return SydadexDirectories.BakDirectory.CombineDirectory("RESTORES").Combine(Me.DatabaseName).ChangeExtension(".bak")
        End If
    End Function
    Private Function IsLocalFile() As Boolean
        ' A location counts as local only when ToFileLocation yields a FileInfoLocation; any other
        ' kind of location is downloaded first.
        Return TypeOf Me.BakLocation.ToFileLocation Is FileInfoLocation
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If Me.Data IsNot Nothing Then
            Exit Function
        End If

        If Not Me.IsLocalFile Then
            Yield New TaskAction(AddressOf Me.DownloadFile, String.Format(Language.Literals.DownloadParameterBetweenQuotes, Me.LocalFile.FullName))
        End If

        Yield New TaskAction(AddressOf Me.ExecuteRestore, Language.Literals.ExecuteRestoreCommand)
    End Function
End Class
