' Backs an editor tab for one text file of the project. It holds the text and tracks unsaved
' changes, and it saves the file (optionally encrypted behind a YAML header), renames it and
' deletes it, exposing these actions as commands. The constructor takes the result of a file read:
' a temporary file is matched to the file it shadows, and an unnamed tab gets a shared creation
' number for its title. Each edit arms a DispatcherTimer whose tick writes a hidden backup copy on
' a worker thread; a successful save or clean-up deletes that copy, and the FileInfo setter moves
' it whenever the path changes. A FileSystemWatcher only raises a flag, which
' RevisarModificacionExterna later turns into a reload prompt. Saving can also rename the file to
' a name derived from its SQL or job content.
Imports ValmeZo
Imports ValmeZo.Language.Literals
Imports Sydadex.Etl.Models
Imports Sydadex.Sql
Imports DorsaVel
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Threading

Namespace Sydadex.Etl.View
Partial Public Class FileViewModel
    Inherits TabViewModelBase

#Region " Statics "
    ''' <summary>
    ''' Extension added after the full file name to build the backup path in FileInfoBackup, so a
    ''' backup of a.sql sits beside it under a.sql plus this extension.
    ''' </summary>
    Public Shared ReadOnly BackupFileExtension As FileExtensions = FileExtensions.bak
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Number shown in the title of an unnamed tab; it stays 0 for tabs opened on an existing file,
    ''' because only the unnamed branches assign it.
    ''' </summary>
    Friend ReadOnly OrdenCreacion As Integer
    ''' <summary>
    ''' Counter shared by every instance and never decremented, so unnamed tabs keep getting rising
    ''' numbers for the whole session even after earlier ones close.
    ''' </summary>
    Private Shared NumCreados As Integer = 0

    ''' <summary>
    ''' The order of steps matters: the timer must exist before Texto is set, because the Texto
    ''' setter starts it, and the encryption flag must be set first so encrypted content never arms
    ''' a plain-text backup. _Project must be assigned before FileInfo, because the FileInfo setter
    ''' computes backup paths from the project folder.
    ''' </summary>
    Sub New(view As TabBase, read As ReadFileOutput, app As App)
        MyBase.New(view)
        AddHandler view.PreviewClosing, AddressOf OnTabPreviewClosing
        _BackupTimer = New DispatcherTimer
        AddHandler _BackupTimer.Tick, AddressOf OnBackupTimer_Tick
        _App = app
        _Project = app.Proyecto

        Dim file = read?.File
        If file IsNot Nothing Then
            _IsFileEncrypted = read.IsEncrypted
            _EncryptionPassword = read.Password
            Texto = read.Content
            ' A temporary file is treated as the backup of the file whose name is this one minus
            ' its last extension. The tab counts as modified when that original is gone or its
            ' text differs from the recovered content.
            If file.IsTempFilename Then
                Dim originalFile As FileInfo = file.Directory.Combine(file.NameWithoutExtension)
                Modificado = Not originalFile.Exists OrElse Not originalFile.ReadAllText.EsIgualA(Texto)
                If Not originalFile.Exists Then
                    NumCreados += 1
                    OrdenCreacion = NumCreados
                    ' With FileInfo still Nothing, this moves the recovered file to the backup
                    ' path of the new unnamed tab, which is built from its numbered title in the
                    ' default directory.
                    RenameOldBackupFile(file)
                Else
                    FileInfo = originalFile
                End If
            Else
                FileInfo = file
            End If
        Else
            'file es null
            NumCreados += 1
            OrdenCreacion = NumCreados
        End If

        ' Records whether the file already carries the name its content suggests, which decides
        ' later whether a save renames it automatically.
        ComprobarTieneNombrePredeterminado()
    End Sub

    ''' <summary>
    ''' Reload and Rename both test Modificado in their CanExecute, so they must be re-queried
    ''' whenever the flag flips.
    ''' </summary>
    Protected Overrides Sub OnModified()
        MyBase.OnModified()
        RecargarDesdeDiscoCommand.RaiseCanExecuteChanged()
        RenombrarCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' A prompt appears only when there are unsaved changes and the tab says it should be saved.
    ''' Cancel keeps the tab open, No closes it without saving, and any other answer saves and keeps
    ''' the tab open if the save fails.
    ''' </summary>
    Protected Overridable Sub OnTabPreviewClosing(sender As TabBase, e As TabClosingEventArgs)
        Dim pedirGuardar = Modificado AndAlso _TabBase.DebeGuardarse
        If pedirGuardar Then
            Select Case UserInteraction.PreguntaCancelable(String.Format(AskSaveChangesOfParameterBetweenQuotes, Titulo))
                Case QuestionResult.Cancel
                    e.Cancel = True
                Case QuestionResult.No
                    e.Cancel = False
                Case Else
                    e.Cancel = Not Guardar()
            End Select
        End If
    End Sub
#End Region

#Region " FileSystemWatcher "
    Private WithEvents _watcher As New IO.FileSystemWatcher

    ''' <summary>
    ''' Watches only the one file name in its directory for last-write changes; an unnamed tab has
    ''' nothing to watch.
    ''' </summary>
    Public Sub IniciarWatcher()
        If FileInfo IsNot Nothing Then
            _watcher.Path = FileInfo.DirectoryName
            _watcher.Filter = FileInfo.Name
            _watcher.NotifyFilter = NotifyFilters.LastWrite
            _watcher.EnableRaisingEvents = True
        End If
    End Sub

    Public Sub FinalizarWatcher()
        _watcher.Dispose()
    End Sub

    ''' <summary>
    ''' Raising is paused while the path is checked and always resumed in Finally, even after an
    ''' exception, which is swallowed. The path comparison ignores case. Only a flag is set here;
    ''' the prompt waits for RevisarModificacionExterna.
    ''' </summary>
    Private Sub _watcher_Changed(sender As Object, e As FileSystemEventArgs) Handles _watcher.Changed
        Try
            _watcher.EnableRaisingEvents = False
            If e.FullPath.ToUpperInvariant = FileInfo.FullName.ToUpperInvariant Then
                ModificadoExternamente = True
            End If
        Catch ex As Exception

        Finally
            _watcher.EnableRaisingEvents = True
        End Try
    End Sub

    Private Sub Watcher_Disposed(sender As Object, e As EventArgs) Handles _watcher.Disposed
        _watcher.EnableRaisingEvents = False
        _watcher = Nothing
    End Sub

    Private ModificadoExternamente As Boolean
    ''' <summary>
    ''' Consumes the flag set by the watcher: it clears the flag first so one external change
    ''' prompts once, brings the tab to the front, and reloads only if the user agrees.
    ''' </summary>
    Public Sub RevisarModificacionExterna()
        If ModificadoExternamente Then
            ModificadoExternamente = False
            _TabBase.IsSelected = True
            If UserInteraction.Question(String.Format(TheFileParameterBetweenQuotesHasBeenModifiedFromAnotherApplicationAskWantReloadFile, FileInfo.Name)) Then
                RecargarFichero()
            End If
        End If
    End Sub
#End Region

#Region " FileInfo "
    Public Property FileInfo As FileInfo
        Get
            Return _FileInfo
        End Get
        Set
            ' The old backup path is captured before the path changes, so a pending backup can be
            ' moved to the backup path of the new file. The watcher is then re-pointed and all
            ' dependent commands refreshed.
            Dim ana = FileInfoBackup
            _FileInfo = Value
            RenameOldBackupFile(ana)
            IniciarWatcher()
            RaiseFileInfoChanged()
        End Set
    End Property
    Private _FileInfo As FileInfo

    ''' <summary>
    ''' When the file has no path, the backup goes in the default directory under the tab name with
    ''' the default extension, for example the numbered temporary title plus .sql plus the backup
    ''' extension.
    ''' </summary>
    Private ReadOnly Property FileInfoBackup As IO.FileInfo
        Get
            If FileInfo IsNot Nothing Then
                Return FileInfo.Directory.Combine(FileInfo.Name, BackupFileExtension)
            Else
                Dim backup = CoalesceDefaultDirectory.Combine(Nombre, DefaultExtension)
                Return backup.Directory.Combine(backup.Name, BackupFileExtension)
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Titulo As String
        Get
            If FileInfo Is Nothing Then
                Return String.Format(ValmeZo.Language.Literals.TemporaryParameter, OrdenCreacion)
            Else
                Return FileInfo.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' A lock icon marks encrypted files in the tab header; plain files show no icon.
    ''' </summary>
    Public Overridable ReadOnly Property HeaderIcon As ImageSource
        Get
            If IsFileEncrypted Then
                Return Recursos.BitmapImage("Resources/img/16x16/lock.png")
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' For an unnamed tab Nombre falls back to the numbered title, which is also what
    ''' FileInfoBackup and the default-name logic use.
    ''' </summary>
    Public Overrides ReadOnly Property Nombre As String
        Get
            If FileInfo Is Nothing Then
                Return Titulo
            Else
                Return FileInfo.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' Every command whose CanExecute depends on FileInfo is listed here; a new command with that
    ''' dependency needs to be added to this list.
    ''' </summary>
    Protected Overridable Sub RaiseFileInfoChanged()
        RaisePropertyChanged(NameOf(FileInfo))
        RaisePropertyChanged(NameOf(Titulo))
        RaisePropertyChanged(NameOf(Nombre))
        SoloLecturaCommand.RaiseCanExecuteChanged()
        CopiarNombreCompletoArchivoCommand.RaiseCanExecuteChanged()
        CopiarNombreArchivoCommand.RaiseCanExecuteChanged()
        CopiarRutaArchivoCommand.RaiseCanExecuteChanged()
        RecargarDesdeDiscoCommand.RaiseCanExecuteChanged()
        AbrirUbicacionCommand.RaiseCanExecuteChanged()
        OpenWithTextEditorCommand.RaiseCanExecuteChanged()
        GuardarComoCommand.RaiseCanExecuteChanged()
        RenombrarCommand.RaiseCanExecuteChanged()
        EliminarCommand.RaiseCanExecuteChanged()
    End Sub
#End Region

#Region "Texto"
    ''' <summary>
    ''' For EncryptedFiles, its value is only the file content, not the header.
    ''' </summary>
    Public Property Texto As String
        Get
            Return _Texto
        End Get
        Set(value As String)
            _Texto = value
            RaisePropertyChanged(NameOf(Texto))
            ' Only plain files get a backup, and each assignment re-arms the timer for 15 seconds.
            ' Setting Texto does not itself mark the tab modified.
            If Not IsFileEncrypted Then
                _BackupTimer.Interval = TimeSpan.FromSeconds(15)
                _BackupTimer.Start()
            End If
        End Set
    End Property
    Protected _Texto As String
#End Region

#Region "Modificado"
    Public Property Modificado As Boolean
        Get
            Return _Modificado
        End Get
        Set
            ' The flag feeds the close prompt, the backup writer and the CanExecute of Reload and
            ' Rename through OnModified.
            _Modificado = Value
            RaisePropertyChanged(NameOf(Modificado))
            OnModified()
        End Set
    End Property
    Private _Modificado As Boolean
#End Region

#Region "IsReadOnly"
    Public Property IsReadOnly As Boolean
        Get
            Return _IsReadOnly
        End Get
        Set(value As Boolean)
            _IsReadOnly = value
            RaisePropertyChanged(NameOf(IsReadOnly))
        End Set
    End Property
    Private _IsReadOnly As Boolean
#End Region

#Region "CustomCommands"
    Public Property CustomCommands As IEnumerable(Of Comando)
        Get
            Return _CustomCommands
        End Get
        Set(value As IEnumerable(Of Comando))
            _CustomCommands = value
        End Set
    End Property
    Private _CustomCommands As IEnumerable(Of Comando)
#End Region

#Region " Proyecto "
    Protected ReadOnly _App As App
    Private _Project As Proyecto
    Public ReadOnly Property Project As Proyecto
        Get
            Return _Project
        End Get
    End Property
#End Region

#Region " Guardado fichero "
    Private _IsFileEncrypted As Boolean
    Private _EncryptionPassword As String
    Public ReadOnly Property IsFileEncrypted As Boolean
        Get
            Return _IsFileEncrypted
        End Get
    End Property

    Public ReadOnly Property EncryptionPassword As String
        Get
            Return _EncryptionPassword
        End Get
    End Property

    ''' <summary>
    ''' Reads the file back with the stored password when it is encrypted. If the read fails, or
    ''' there is no file, the editor text becomes empty and any error is shown to the user.
    ''' </summary>
    Public Overridable Sub RecargarFichero()
        Dim text = String.Empty
        If FileInfo IsNot Nothing Then
            Try
                If IsFileEncrypted Then
                    text = FileInfo.ReadAllTextEncrypted(EncryptionPassword)
                Else
                    text = FileInfo.ReadAllText()
                End If
            Catch exABase As Exception
                text = String.Empty
                UserInteraction.Box(exABase)
            End Try
        End If
        Texto = text
    End Sub

    Public Property SoloLecturaCommand As Comando = New Comando(AddressOf CambiarSoloLectura)
    Public Property CopiarNombreCompletoArchivoCommand As Comando = New Comando(CopyFileFullPath, Sub() SystemClipboard.Copy(FileInfo.FullName), Function() FileInfo IsNot Nothing)
    Public Property CopiarNombreArchivoCommand As Comando = New Comando(CopyFileName, Sub() SystemClipboard.Copy(FileInfo.Name), Function() FileInfo IsNot Nothing)
    Public Property CopiarRutaArchivoCommand As Comando = New Comando(CopyFolderPath, Sub() SystemClipboard.Copy(FileInfo.DirectoryName), Function() FileInfo IsNot Nothing)
    ''' <summary>
    ''' Reload is offered only when there are unsaved changes to throw away, and Rename only when
    ''' there are none, because renaming saves the current text.
    ''' </summary>
    Public Property RecargarDesdeDiscoCommand As Comando = New Comando(ReloadFromDisc, AddressOf RecargarDesdeDisco, Function() FileInfo IsNot Nothing AndAlso Modificado)
    Public Property AbrirUbicacionCommand As Comando = New Comando(OpenFileLocation, Sub() Common.ExtensionesDeFileInfo.OpenInExplorer(FileInfo), Function() FileInfo IsNot Nothing)
    Public Property OpenWithTextEditorCommand As Comando = New Comando(OpenInTextEditor, Sub() FileInfo.OpenWithTextEditor(), Function() FileInfo IsNot Nothing)
    Public Property GuardarComoCommand As Comando = New Comando(SaveAs, AddressOf GuardarComo, Function() FileInfo IsNot Nothing)
    Public Property RenombrarCommand As Comando = New Comando(Rename, Sub() Renombrar(), Function() FileInfo IsNot Nothing AndAlso Not Modificado)
    ''' <summary>
    ''' Auto-rename is limited to files that have the default extension (.sql unless a subclass
    ''' overrides it).
    ''' </summary>
    Public Property AutoRenombrarCommand As Comando = New Comando(AutoRename, AddressOf AutoRenombrar, Function() FileInfo IsNot Nothing AndAlso FileInfo.FileExtension = DefaultExtension)
    Public Property EliminarCommand As Comando = New Comando(Delete, AddressOf Eliminar, Function() FileInfo IsNot Nothing)

    Private Sub RecargarDesdeDisco()
        If UserInteraction.Question(AskEnsureWantReloadFileAndLoseChanges) Then
            RecargarFichero()
        End If
    End Sub

    ''' <summary>
    ''' Switching into read-only mode is refused while there are unsaved changes; switching out of
    ''' it is always allowed.
    ''' </summary>
    Private Sub CambiarSoloLectura()
        If Not IsReadOnly AndAlso Modificado Then
            UserInteraction.Box(YoMustSaveChangesBeforeSettingThisFileOnReadonlyMode)
        Else
            IsReadOnly = Not IsReadOnly
        End If
    End Sub

    Private Function ShouldIncludeFileInProject() As Boolean
        Return FileInfo.FileExtension = FileExtensions.Sql
    End Function

    ''' <summary>
    ''' An unnamed tab goes through Save As. After that, a .sql file is added to the project, and if
    ''' every statement parsed from the text (without its YAML header) is virtual, the user may
    ''' register the file as a declaration file by its path relative to the project folder. A tab
    ''' that has a file saves without asking.
    ''' </summary>
    Public Overrides Function Guardar() As Boolean
        If FileInfo Is Nothing Then
            Dim guardado = GuardarComo()
            If guardado Then
                If ShouldIncludeFileInProject() Then
                    Project.IncludeFile(FileInfo)
                End If
                Dim script = Texto?.RemoveYamlHeader.TryToStatements?.NullIfEmpty
                If script IsNot Nothing Then
                    If script.All(Function(stm) TypeOf stm Is IVirtualStatement) Then
                        If UserInteraction.Question(AskWantToAddThisFileToTheProjectDeclarationsList) Then
                            Dim path = Project.Carpeta.RelativePath(FileInfo)
                            Project.AddDeclarationFile(path)
                        End If
                    End If
                End If
            End If
            Return guardado
        Else
            Return GuardarCambiosSinPreguntar()
        End If
    End Function

    Protected Overridable Function AllowSave() As Boolean
        Return True
    End Function

#Region "Extensions"
    Protected Overridable Function Extensions() As IEnumerable(Of FileExtensions)
        Return MainViewModel.EtlExtensions
    End Function
#End Region

#Region "DefaultExtension"
    Protected Overridable Function DefaultExtension() As FileExtensions
        Return FileExtensions.Sql
    End Function
#End Region

#Region "DefaultDirectory"
    Protected Overridable Function DefaultDirectory() As DirectoryInfo
        Return Project.Carpeta.CombineDirectory("My Files")
    End Function
    ''' <summary>
    ''' Uses the default directory only when it exists. A Nothing directory makes the nullable test
    ''' Nothing OrElse False, which is False, so the project folder is used.
    ''' </summary>
    Protected Function CoalesceDefaultDirectory() As DirectoryInfo
        If DefaultDirectory?.Exists OrElse False Then
            Return DefaultDirectory()
        Else
            Return Project.Carpeta
        End If
    End Function
#End Region

    ''' <summary>
    ''' For an existing file the dialog starts at its name and folder. For an unnamed tab the name
    ''' and extension come from the content-derived suggestion, so a job action suggests the job
    ''' extension. The callers treat a Nothing result as a cancelled dialog.
    ''' </summary>
    Private Function DialogoGuardar() As FileInfo
        Dim opciones As New SaveFileDialogOptions With {
            .Extensions = Extensions(),
            .DefaultExtension = DefaultExtension()
        }

        If FileInfo IsNot Nothing Then
            opciones.DefaultFileName = FileInfo.Name
            opciones.InitialDirectory = FileInfo.Directory
        ElseIf Project IsNot Nothing Then
            Dim finfo = DefaultFileInfo()
            opciones.DefaultFileName = finfo?.Name
            opciones.InitialDirectory = CoalesceDefaultDirectory()
            If finfo IsNot Nothing Then
                opciones.DefaultExtension = finfo.FileExtension
            End If
        End If
        Return SaveFileDialog.SelectFile(opciones)
    End Function

    ''' <summary>
    ''' The path is switched before writing, so the backup is moved and the watcher re-pointed to
    ''' the chosen file, and the save reports that the path changed.
    ''' </summary>
    Public Function GuardarComo() As Boolean
        Dim file = DialogoGuardar()
        If file IsNot Nothing Then
            FileInfo = file
            Return SaveWithoutAsk(True)
        Else
            Return False
        End If
    End Function

    Protected Overridable Sub BeforeSave()

    End Sub

    Protected Overridable Sub AfterSave(fileInfoHasChanged As Boolean)

    End Sub

    ''' <summary>
    ''' BeforeSave runs even when AllowSave then refuses. The default name is computed from the text
    ''' before the write. The watcher is paused so this write is not reported as an external change.
    ''' Only after the write succeeds are the backup timer stopped, the modified flag cleared and
    ''' the backup deleted.
    ''' </summary>
    Private Function SaveWithoutAsk(fileInfoHasChanged As Boolean) As Boolean
        BeforeSave()
        If AllowSave() Then
            Dim guardado = False
            Dim defaultFile = DefaultFileInfo()
            Try
                _watcher.EnableRaisingEvents = False
                Dim content = Texto
                If IsFileEncrypted Then
                    content = content.EncryptWithYamlHeader(EncryptionPassword)
                End If
                FileInfo.TryGuardarFicheroDeTexto(content)
                _BackupTimer.Stop()
                Modificado = False
                guardado = True
                DeleteFileBackup()
            Catch ex As Exception
                UserInteraction.Box(ex)
            Finally
                _watcher.EnableRaisingEvents = True
            End Try

            ' Auto-rename after saving happens only if the file had its default name before. For
            ' example, dbo.Orders.sql whose CREATE TABLE now names dbo.Items is renamed to the
            ' dbo.Items name, unless a file by that name already exists.
            If TieneNombrePredeterminado AndAlso defaultFile IsNot Nothing AndAlso FileInfo.FullName <> defaultFile.FullName Then
                If defaultFile.Exists() Then
                    UserInteraction.Box(String.Format(ItIsNotPossibleToAutomaticallyRenameThisFileAnotherFileCalledParameterBetweenParenthesesAlreadyExists, defaultFile.Name))
                Else
                    Renombrar(defaultFile)
                End If
            End If
            ' Recomputed after any rename so the next save compares against the current name.
            ComprobarTieneNombrePredeterminado()

            If guardado Then
                AfterSave(fileInfoHasChanged)
            End If
            Return guardado
        Else
            Return False
        End If
    End Function

    Public Function GuardarCambiosSinPreguntar() As Boolean
        Return SaveWithoutAsk(False)
    End Function

    Public Sub Renombrar()
        Renombrar(DialogoGuardar)
    End Sub

    ''' <summary>
    ''' The project entry is looked up under the old path before the switch. The default-name flag
    ''' is cleared so the nested save cannot trigger a second automatic rename. The old file is
    ''' deleted only once the new one exists on disk, and the project entry is given the new path
    ''' relative to the project folder.
    ''' </summary>
    Private Sub Renombrar(newFileInfo As FileInfo)
        If newFileInfo IsNot Nothing Then
            Dim prevFileInfo = FileInfo
            Dim sydadexFile = Project.BuscarFile(prevFileInfo)
            FileInfo = newFileInfo
            TieneNombrePredeterminado = False
            GuardarCambiosSinPreguntar()
            If FileInfo.FullName <> prevFileInfo.FullName Then
                If FileInfo.ExistsNow Then prevFileInfo.DeleteIfExists
                If sydadexFile IsNot Nothing Then sydadexFile.FilePath = Project.Carpeta.RelativePath(FileInfo)
                Project?.RaiseProjectFilesChanged()
            End If
        End If
    End Sub

#Region "Automatic defaulting"
    Private Function TryGetStatements() As IEnumerable(Of IStatement)
        ' A parse failure yields Nothing instead of an exception, and every caller of the
        ' default-name logic tolerates that.
        Return [Try](Function() Texto.ToStatements, Nothing)
    End Function

    ''' <summary>
    ''' Matches statements by the name of their type, case-insensitively, so every kind of CREATE
    ''' counts.
    ''' </summary>
    Private Function FirstCreate() As IStatement
        ' The first statement that creates an object: its type reads CREATE TABLE, CREATE VIEW, CREATE PROCEDURE...
        Return TryGetStatements.EmptyIfNull.FirstOrDefault(Function(stm) stm.Type.ToString.StartsWith("Create", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Returns a result only when the whole text is exactly one statement and that statement is an
    ''' ETL statement.
    ''' </summary>
    Private Function SingleLoadStatement() As IEtlStatement
        Dim stmList = TryGetStatements.EmptyIfNull
        If stmList.Count = 1 Then
            Return stmList.Single.TryCast(Of IEtlStatement)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Candidates are tried in a fixed order: the first CREATE (for a procedure flagged as
    ''' auto-named, its body table name is used instead), a lone ETL statement, text that
    ''' deserializes to an EngineAction (which also switches the extension to job), and then the
    ''' statement type plus identifier of the first statement. The folder is that of the current
    ''' file, or the project folder for an unnamed tab. Nothing means no name can be derived.
    ''' </summary>
    Protected Overridable Function DefaultFileInfo() As FileInfo
        Dim dinfo = If(FileInfo Is Nothing, Project.Carpeta, FileInfo.Directory)
        Dim scriptStms = TryGetStatements()
        Dim createStm = FirstCreate()
        Dim loadStm = SingleLoadStatement()
        Dim importAction = Texto.TrySydadexDeserialize(Of EngineAction)
        Dim defaultName As String = Nothing
        Dim defExtension = DefaultExtension()
        If createStm?.MainIdentifier IsNot Nothing Then
            defaultName = createStm.MainIdentifier.FullName
            Dim cp = createStm.TryCast(Of ICreateProcedure)
            If cp?.Autonamed.ByDefaultFalse Then
                defaultName = cp.BodyTableName
            End If
        ElseIf loadStm IsNot Nothing Then
            defaultName = loadStm.MainIdentifier.FullName
        ElseIf importAction IsNot Nothing Then
            defExtension = FileExtensions.job
            defaultName = importAction?.ToString.NullIfEmpty
        ElseIf scriptStms?.FirstOrDefault?.MainIdentifier IsNot Nothing Then
            With scriptStms.First
                defaultName = $"{ .StatementType} { .MainIdentifier.FullName}"
            End With
        End If
        If defaultName IsNot Nothing Then
            Dim uniqueName = defaultName
            Return dinfo.Combine(uniqueName, defExtension)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' False for an unnamed tab or when no name can be derived. Otherwise the full paths are
    ''' compared as exact, case-sensitive strings.
    ''' </summary>
    Private Function EsDefaultFile() As Boolean
        If FileInfo Is Nothing Then Return False
        Dim dfp = DefaultFileInfo()
        If dfp Is Nothing Then Return False
        Return dfp.FullName = FileInfo.FullName
    End Function

    Protected Sub ComprobarTieneNombrePredeterminado()
        TieneNombrePredeterminado = EsDefaultFile()
    End Sub

    ''' <summary>
    ''' True only while the current path equals the content-derived default. SaveWithoutAsk renames
    ''' automatically only when it is set, and Renombrar clears it.
    ''' </summary>
    Private TieneNombrePredeterminado As Boolean

    ''' <summary>
    ''' The result starts as the warning that no name could be derived and is overwritten for each
    ''' case found. A declined question or a successful rename returns without showing any message.
    ''' </summary>
    Private Sub AutoRenombrar()
        Dim res As New ExecutionResult(SydadexEtlCannotDetermineADefaultNameForThisFile, MessageStyle.Warning)
        Dim dfile = DefaultFileInfo()
        If dfile IsNot Nothing Then
            If dfile.Name = FileInfo.Name Then
                res.Message = TheFileNameAlreadyMatchesTheDefaultName
                res.Style = MessageStyle.Notice
            ElseIf dfile.Exists Then
                res.Message = String.Format(CannotRenameFileBecauseAnotherFileNamedParameterBetweenQuotesAlreadyExists, dfile.Name)
                res.Style = MessageStyle.Exclamation
            Else
                If Not UserInteraction.Question(String.Format(AskWantRenameThisFileToParameter, dfile.Name)) Then Return
                Try
                    Renombrar(dfile)
                    Return
                Catch exABase As Exception
                    res.Message = String.Format(ThereWasAnErrorRenamingTheFileColonParameter, exABase.Message)
                    res.Style = MessageStyle.Warning
                End Try
            End If
        End If
        UserInteraction.Box(res)
    End Sub
#End Region

#Region "Eliminar"
    ''' <summary>
    ''' Asks before deleting. Refresh makes Exists reflect the disk again, so the tab is closed only
    ''' when the file is really gone; if the user declines, the tab stays open.
    ''' </summary>
    Public Sub Eliminar()
        FileInfo.EliminarArchivoPidiendoConfirmacion
        FileInfo.Refresh()
        If Not FileInfo.Exists Then
            FileInfo = Nothing
            _TabBase.Cerrar()
        End If
    End Sub
#End Region
#End Region

#Region " Clean-up "
    ''' <summary>
    ''' Stops the watcher and the timer and detaches both handlers. The backup is deleted unless the
    ''' application is crashing, in which case it is left on disk.
    ''' </summary>
    Public Overrides Sub ClearResources()
        MyBase.ClearResources()
        FinalizarWatcher()
        RemoveHandler _TabBase.PreviewClosing, AddressOf OnTabPreviewClosing
        _BackupTimer.Stop()
        RemoveHandler _BackupTimer.Tick, AddressOf OnBackupTimer_Tick
        If Not SydadexApplication.Current.IsCrashing Then
            DeleteFileBackup()
        End If
    End Sub

    ''' <summary>
    ''' Moves an existing backup from an earlier path to the current backup path unless both are the
    ''' same file. Failures are ignored.
    ''' </summary>
    Private Sub RenameOldBackupFile(oldBackupFile As IO.FileInfo)
        If oldBackupFile IsNot Nothing AndAlso oldBackupFile.ExistsNow AndAlso Not oldBackupFile.IsSameFile(FileInfoBackup) Then
            [Try](Sub() oldBackupFile.MoveTo(FileInfoBackup.FullName))
        End If
    End Sub

    Private Sub DeleteFileBackup()
        [Try](Sub() FileInfoBackup.DeleteIfExists())
    End Sub
#End Region

#Region " Backup copy "
    Protected Overridable Sub OnBeforeSaveBackup()

    End Sub

    Private _BackupTimer As DispatcherTimer
    ''' <summary>
    ''' The timer is one-shot: it stops itself, and the file write runs on a worker thread so the UI
    ''' is not blocked.
    ''' </summary>
    Private Async Sub OnBackupTimer_Tick(sender As Object, e As EventArgs)
        _BackupTimer.Stop()
        Await Task.Run(AddressOf SaveBackup)
    End Sub

    ''' <summary>
    ''' Writes only when there are unsaved changes to a plain file. The copy is marked hidden, and
    ''' any failure is reported silently so a failed backup never interrupts editing.
    ''' </summary>
    Friend Sub SaveBackup()
        If Modificado AndAlso Not IsFileEncrypted Then
            Try
                FileInfoBackup.CreateOrUpdate(Texto)
                FileInfoBackup.Attributes = FileInfoBackup.Attributes Or IO.FileAttributes.Hidden
            Catch ex As Exception
                ex.ExcepcionSilenciosa
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes at once, on the calling thread, a backup that the timer has not yet written; nothing
    ''' happens when no edit is pending.
    ''' </summary>
    Friend Sub SaveBackupIfPending()
        If _BackupTimer.IsEnabled Then
            _BackupTimer.Stop()
            SaveBackup()
        End If
    End Sub
#End Region

    Public Overrides Function ToString() As String
        Return $"{MyBase.ToString}: {Titulo}"
    End Function
End Class
End Namespace
