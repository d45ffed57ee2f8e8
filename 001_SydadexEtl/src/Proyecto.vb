' Models an ETL project stored in a folder. It loads the project file, reads the JSON config and
' environment files kept under the ".sydadex" subfolder, and builds a sorted list of SydadexFile
' objects from the visible files in the folder. Lookups for tables, views, procedures and
' functions gather statements from that list each time they are called. Read deserializes the
' project and then sets the directory before anything else runs, because migration, config reading
' and saving all depend on the paths that SetDirectory derives. CreateEngineContext collects the
' connection, catalogs, declarations and replacements that transpiling needs. CustomSave writes
' the project, config and environment files, and the before- and after-save hooks pause the
' project-file watcher around each write.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

Public Class Proyecto
    Implements IEtlProject, ISaveable, ICustomSaveable, IDataModel, IMultiCatalogModel, ICloneStorage

    ''' <summary>
    ''' Only MigrateOptions reads this property. It copies the value, together with NorterenToken,
    ''' into EtlConfig.Norteren and then sets both to Nothing. CreateEngineContext takes its values
    ''' from EtlConfig, not from these properties.
    ''' </summary>
    Public Property NorterenId As String Implements IEtlProject.NorterenId
    Public Property NorterenToken As String Implements IEtlProject.NorterenToken


    Public Event DataSourcesChanged(sender As Object, e As EventArgs)
    ''' <summary>
    ''' The setter compares the old and new values by their serialized text, not by reference.
    ''' Assigning a different collection with identical content therefore raises no
    ''' DataSourcesChanged.
    ''' </summary>
    Public Property DataSources As IEnumerable(Of IDataSource)
        Get
            Return _DataSources
        End Get
        Set(value As IEnumerable(Of IDataSource))
            Dim origValue = _DataSources
            _DataSources = value
            If origValue.SydadexSerialize <> value.SydadexSerialize Then
                RaiseEvent DataSourcesChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    Private _DataSources As IEnumerable(Of IDataSource)

    ''' <summary>
    ''' The project's name is the name of its folder, so renaming the folder renames the project.
    ''' </summary>
    Public ReadOnly Property Name As String Implements IEtlProject.Name, IDataModel.Name
        Get
            Return Carpeta.Name
        End Get
    End Property

    ''' <summary>
    ''' Matches by IsSameFile instead of comparing path strings. It returns Nothing when the file is
    ''' not part of the project.
    ''' </summary>
    Public Function BuscarFile(fi As IO.FileInfo) As SydadexFile
        Return SydadexFiles.Where(Function(f) f.FileInfo.IsSameFile(fi)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Each Buscar lookup rebuilds the full name-sorted list from every file and returns the first
    ''' name match, or Nothing. Because OrderBy is stable, when two files define the same name the
    ''' one earlier in _ProjectFiles wins.
    ''' </summary>
    Public Function BuscarProcedimiento(nombre As String) As ProcedureStatementInfo
        Return Procedimientos.Where(Function(s) s.Name.EsIgualA(nombre)).FirstOrDefault
    End Function
    Public Function BuscarFuncion(nombre As String) As FunctionStatementInfo
        Return Funciones.Where(Function(s) s.Name.EsIgualA(nombre)).FirstOrDefault
    End Function
    Public Function BuscarTabla(nombre As String) As TableStatementInfo
        Return AllTables().Where(Function(s) s.Name.EsIgualA(nombre)).FirstOrDefault
    End Function
    Public Function BuscarVista(nombre As String) As ViewStatementInfo
        Return AllViews().Where(Function(s) s.Name.EsIgualA(nombre)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Every property backed by GetInstrucciones returns a fresh list on each access. Changing that
    ''' list does not change the project.
    ''' </summary>
    Public ReadOnly Property Procedimientos As List(Of ProcedureStatementInfo)
        Get
            Return GetInstrucciones(Of ProcedureStatementInfo)()
        End Get
    End Property

    ''' <summary>
    ''' Exposes Tablas under the catalog-model interface. No separate collection is kept.
    ''' </summary>
    Public ReadOnly Property Tables As IEnumerable(Of ITableModel) Implements IMultiCatalogModel.Tables
        Get
            Return Tablas
        End Get
    End Property

    Public ReadOnly Property Tablas As IEnumerable(Of TableStatementInfo)
        Get
            Return GetInstrucciones(Of TableStatementInfo)()
        End Get
    End Property
    Public ReadOnly Property Databases As List(Of DatabaseStatementInfo)
        Get
            Return GetInstrucciones(Of DatabaseStatementInfo)()
        End Get
    End Property
    Public ReadOnly Property Esquemas As List(Of Esquema)
        Get
            Return GetInstrucciones(Of Esquema)()
        End Get
    End Property
    Public ReadOnly Property Funciones As List(Of FunctionStatementInfo)
        Get
            Return GetInstrucciones(Of FunctionStatementInfo)()
        End Get
    End Property
    Public ReadOnly Property Vistas As List(Of ViewStatementInfo)
        Get
            Return GetInstrucciones(Of ViewStatementInfo)()
        End Get
    End Property
    Public ReadOnly Property VirtualViews As List(Of VirtualViewStatementInfo)
        Get
            Return GetInstrucciones(Of VirtualViewStatementInfo)()
        End Get
    End Property
    Public ReadOnly Property Selects As IEnumerable(Of SelectStatementInfo)
        Get
            Return GetInstrucciones(Of SelectStatementInfo)()
        End Get
    End Property

    ''' <summary>
    ''' Collects the Origenes of every select statement and removes duplicates without regard to
    ''' case. For example, "Sales" and "SALES" collapse into one entry.
    ''' </summary>
    Public ReadOnly Property Origenes As IEnumerable(Of String) Implements IEtlProject.Origenes
        Get
            Return Selects.SelectMany(Function(s) s.Origenes).DistinctCaseInsensitive.ToList
        End Get
    End Property
    Public ReadOnly Property Loads As IEnumerable(Of LoadStatementInfo)
        Get
            Return GetInstrucciones(Of LoadStatementInfo)()
        End Get
    End Property

    ''' <summary>
    ''' Tables take precedence: a view is only looked up when no table has the name.
    ''' </summary>
    Public Function FindTableOrViewByName(name As String) As StatementInfo
        Dim result As StatementInfo = BuscarTabla(name)
        If result Is Nothing Then
            result = BuscarVista(name)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Asks each file in _ProjectFiles order. The query is lazy, so it stops at the first file that
    ''' returns a statement.
    ''' </summary>
    Public Function FindStatementByName(name As String) As StatementInfo
        Dim query = From f In _ProjectFiles
                    Let Statement = f.FindStatementByName(name)
                    Where Statement IsNot Nothing
                    Select Statement
        Return query.FirstOrDefault()
    End Function

    ''' <summary>
    ''' Returns a deferred query, so the deployable set and its full-path order are recomputed on
    ''' every enumeration.
    ''' </summary>
    Public Function DeployFiles() As IEnumerable(Of IO.FileInfo)
        Dim archivos = From f In SydadexFiles Where f.EsDeployable Order By f.FileInfo.FullName Select f.FileInfo
        Return archivos
    End Function

    Public Function AllTables() As IEnumerable(Of TableStatementInfo)
        Return GetInstrucciones(Of TableStatementInfo)()
    End Function

    Public Function AllViews() As IEnumerable(Of ViewStatementInfo)
        Return GetInstrucciones(Of ViewStatementInfo)()
    End Function

    Public Function AllProcedures() As IEnumerable(Of ProcedureStatementInfo)
        Return GetInstrucciones(Of ProcedureStatementInfo)()
    End Function

    ''' <summary>
    ''' Returns a result only when exactly one procedure is flagged IsMain. With zero flagged, or
    ''' with two (Count = 2), the result is Nothing.
    ''' </summary>
    Public Function MainProcedure() As ProcedureStatementInfo
        Return If(AllMainProcedures.Count = 1, AllMainProcedures.Single, Nothing)
    End Function

    Public Function AllMainProcedures() As IEnumerable(Of ProcedureStatementInfo)
        Return AllProcedures.Where(Function(p) p.IsMain)
    End Function

    Public Function AllFunctions() As IEnumerable(Of FunctionStatementInfo)
        Return GetInstrucciones(Of FunctionStatementInfo)()
    End Function

    ''' <summary>
    ''' Shared source for every statement listing. It takes the statements of type T from each file
    ''' in _ProjectFiles order and sorts them by Name.
    ''' </summary>
    Private Function GetInstrucciones(Of T As StatementInfo)() As List(Of T)
        Return SydadexFiles.SelectMany(Function(f) f.GetInstrucciones(Of T)()).OrderBy(Function(i) i.Name).ToList
    End Function

    ''' <summary>
    ''' Evaluates CatalogsWithReference on every table and view so that its getter runs. The
    ''' returned values are not kept.
    ''' </summary>
    Public Sub CheckTablesUsedByCatalogs()
        Dim AllTables As List(Of TableOrViewStatementInfo) = Tablas.Cast(Of TableOrViewStatementInfo).Concat(Vistas).ToList()
        AllTables.ForEach(Sub(t)
                              Dim unused = t.CatalogsWithReference
                          End Sub)
    End Sub


    ''' <summary>
    ''' The project file's body is the serialized Proyecto itself. Config and environment are
    ''' written separately by CustomSave.
    ''' </summary>
    Private Function FileContent() As String Implements ISaveable.FileContent
        Return Me.SydadexSerialize()
    End Function
    Public ReadOnly Property ArchivoProyecto As FileInfo
        Get
            Return Carpeta.EtlProjectFile
        End Get
    End Property
    Public ReadOnly Property SaveLocation As FileLocation Implements ISaveable.SaveLocation
        Get
            Return ArchivoProyecto.ToFileLocation
        End Get
    End Property

    ''' <summary>
    ''' Copies the template files first, then builds the project object. In the demo case it is read
    ''' from the copied project file; otherwise it is built from defaults. Finally it tries to save.
    ''' </summary>
    Public Shared Function CreateProject(projectDir As IO.DirectoryInfo, connection As IDataSource, copyDemoProject As Boolean) As Proyecto
        CopyDefaultProject(projectDir, copyDemoProject)
        ' The JSON round trip produces a separate DataSourceBase. Renaming it to the machine name
        ' below leaves the caller's connection untouched.
        connection = connection?.Cast(Of DataSourceBase)()?.JsonSerialize()?.JsonDeserialize(Of DataSourceBase)()
        If connection IsNot Nothing Then
            connection.Name = Device.ComputerName
        End If

        Dim newProject As Proyecto
        If copyDemoProject Then
            newProject = projectDir.EtlProjectFile().SydadexDeserialize(Of Proyecto)()
            ' Must run before ReadConfig, which reads ConfigFile and EnvironmentFile, the paths
            ' that SetDirectory derives.
            newProject.SetDirectory(projectDir.AddEndingSlashIfMissing)
            ReadConfig(newProject)
            If connection IsNot Nothing Then
                newProject.Environment.Connections = New List(Of IDataSource)({connection})
            Else
                ' Requires the copied demo environment to have at least one connection, and that
                ' connection must be a DatasourceSqlServer. Otherwise First or DirectCast throws.
                Dim newCon = DirectCast(newProject.Environment.Connections.First(), ValmeZo.DatasourceSqlServer)
                newCon.Name = Device.ComputerName
                newCon.Server = Device.ComputerName
            End If
        Else
            ' A non-demo project starts with the source and job views shown, the default ETL
            ' options, a single declaration file pointing at DefaultLoggerFile, and an empty
            ' environment named "Default".
            newProject = New Proyecto With {
                .IsSourceViewVisible = True,
                .IsJobViewVisible = True,
                .EtlConfig = New EtlConfig() With {.EtlOptions = EtlResources.DefaultEtlOptions,
                                                   .DeclarationLocations = {Proyecto.DefaultLoggerFile}},
                .Environment = New EtlEnvironment With {.Name = "Default"}
            }

            If connection IsNot Nothing Then
                newProject.Environment.Connections = New List(Of IDataSource)({connection})
            End If


            newProject.SetDirectory(projectDir.AddEndingSlashIfMissing)
        End If


        ' The returned object has not built its file list, because CreateSydadexFiles is not
        ' called here.
        newProject.TrySave()

        Return newProject
    End Function

    ''' <summary>
    ''' Serves both as the default declaration location and as one of the files copied into a
    ''' minimal project, so new projects declare a file that exists.
    ''' </summary>
    Private Const DefaultLoggerFile As String = "Procedures\Strategies.sql"

    ''' <summary>
    ''' With fullCopy the whole template is extracted into the project folder. Otherwise the
    ''' template goes to a temporary folder, and only the three essential files are copied into the
    ''' project. Initialization.sql is written from DefaultInit, and the temporary folder is deleted
    ''' recursively.
    ''' </summary>
    Friend Shared Sub CopyDefaultProject(projectDir As DirectoryInfo, fullCopy As Boolean)

        If fullCopy Then
            EtlResources.ExtractDefaultProjectTo(projectDir)

        Else
            ' Creates the folders first so that the copies below have destination directories.
            projectDir.CombineDirectory("Procedures").CreateIfNotExists
            projectDir.CombineDirectory("Models").CreateIfNotExists
            projectDir.CombineDirectory(DefaultJobsFolderPath).CreateIfNotExists

            Dim tempDir As DirectoryInfo = TempDirectory.CreateTempDirectory()

            EtlResources.ExtractDefaultProjectTo(tempDir)

            Dim essentialFiles As New List(Of String) From {DefaultLoggerFile,
                                                            "Models\audit.Logs.sql",
                                                            "Models\audit.LogStatements.sql"
                                                           }

            For Each relativeFilePath In essentialFiles
                Dim originFile As FileInfo = tempDir.Combine(relativeFilePath)
                Dim destinationFile As FileInfo = projectDir.Combine(relativeFilePath)
                ValmeZo.ExtensionesDeFileInfo.CopyToFile(originFile, destinationFile)
            Next
            projectDir.Combine("Procedures\Initialization.sql").WriteText(EtlResources.DefaultInit)
            tempDir.Delete(True)

        End If
    End Sub

    ''' <summary>
    ''' A folder without a project file first receives the full demo project. It is then read back
    ''' from disk, so the caller always gets a project loaded through Read(FileInfo).
    ''' </summary>
    Public Shared Function Read(projectDir As DirectoryInfo) As Proyecto
        Dim projectFile As FileInfo = projectDir.EtlProjectFile()
        If Not projectFile.ExistsNow() Then
            CreateProject(projectDir, Nothing, True)
        End If
        Dim project = Read(projectFile)
        ' ToList is needed because ForEach is a List method. Each file refreshes its own watcher
        ' after the project has loaded.
        project.SydadexFiles.ToList.ForEach(Sub(ByVal f As SydadexFile) f.ActualizarWatcher())
        Return project
    End Function

    Public Property Carpeta As IO.DirectoryInfo

    Public ReadOnly Property EtlProjectFileLocation As FileLocation Implements IEtlProject.EtlProjectFileLocation

    Private ReadOnly Property ConfigDirectory As DirectoryInfo
    Friend ReadOnly Property ConfigFile As FileInfo
    Friend ReadOnly Property EnvironmentFile As FileInfo

    ''' <summary>
    ''' Callers pass the folder with a trailing separator added.
    ''' </summary>
    Private Sub SetDirectory(dir As DirectoryInfo)
        Carpeta = dir
        ' For a folder "D:\P\", the config files are "D:\P\.sydadex\config.jsonc" and
        ' "D:\P\.sydadex\environment.jsonc".
        _EtlProjectFileLocation = dir.EtlProjectFile.ToFileLocation()
        _ConfigDirectory = dir.CombineDirectory(".sydadex")
        _ConfigFile = ConfigDirectory.Combine("config.jsonc")
        _EnvironmentFile = ConfigDirectory.Combine("environment.jsonc")
    End Sub

    ''' <summary>
    ''' Order matters. MigrateOptions may save, which needs the paths from SetDirectory. ReadConfig
    ''' then replaces EtlConfig and Environment with the contents of the JSON files when those files
    ''' exist. Only after that is the file list built. A missing project file ends in an exception.
    ''' </summary>
    Public Shared Function Read(projectFile As IO.FileInfo) As Proyecto
        Dim newProject As Proyecto

        If projectFile.ExistsNow Then
            newProject = projectFile.SydadexDeserialize(Of Proyecto)
            newProject.SetDirectory(projectFile.Directory.AddEndingSlashIfMissing)
            newProject.MigrateOptions()
            ReadConfig(newProject)
            newProject.CreateSydadexFiles()
        Else
            Throw New NotImplementedException()
        End If

        ' The watcher is set up last, so loading does not trigger ExternalyModified.
        newProject.FileWatcher.ConfigureForFile(newProject.ArchivoProyecto)
        AddHandler newProject.FileWatcher.Changed, AddressOf newProject.OnProjectExternalyModified

        Return newProject
    End Function

    ''' <summary>
    ''' A missing config or environment file leaves the current EtlConfig or Environment as it was,
    ''' whether it came from deserialization or from CreateProject's defaults.
    ''' </summary>
    Private Shared Sub ReadConfig(p As Proyecto)
        If p.ConfigFile.ExistsNow Then
            p.EtlConfig = p.ConfigFile.JsonDeserialize(Of EtlConfig)()
        End If
        If p.EnvironmentFile.ExistsNow Then
            p.Environment = p.EnvironmentFile.ToFileLocation.JsonDeserializeEtlEnvironment
        End If
    End Sub

    ''' <summary>
    ''' Holds relative paths. CreateSydadexFiles compares them with TraversalRelativePath, and
    ''' ExcludeFile and IncludeFile compare them with SydadexFile.FilePath. List.Contains compares
    ''' ordinally, so paths that differ only in case count as different entries.
    ''' </summary>
    Public Property ExcludedFiles As New List(Of String)
    Private _ProjectFiles As List(Of SydadexFile)

    ''' <summary>
    ''' Every visible file under Carpeta whose relative path is not excluded becomes a SydadexFile
    ''' owned by this project. The list is then sorted by SortedCronofiles.
    ''' </summary>
    Private Sub CreateSydadexFiles()
        Dim allEtlFiles = Carpeta.GetAllVisibleFiles().
                              Where(Function(file) Not ExcludedFiles.Contains(TraversalRelativePath(Carpeta, file))).
                              Select(Function(file) New SydadexFile(Me, file))
        _ProjectFiles = New List(Of SydadexFile)(SortedCronofiles(allEtlFiles))
    End Sub


    ''' <summary>
    ''' OrderBy on a Boolean puts False before True, so non-deployable files come first and each
    ''' group is then sorted by FilePath. For example, a deployable "A.sql" sorts after a
    ''' non-deployable "Z.sql".
    ''' </summary>
    Private Shared Function SortedCronofiles(sydadexFiles As IEnumerable(Of SydadexFile)) As IEnumerable(Of SydadexFile)
        Return sydadexFiles.OrderBy(Function(f) f.EsDeployable()).ThenBy(Function(f) f.FilePath)
    End Function

    ''' <summary>
    ''' Stays Nothing until CreateSydadexFiles has run.
    ''' </summary>
    Public ReadOnly Property SydadexFiles As IEnumerable(Of SydadexFile)
        Get
            Return _ProjectFiles
        End Get
    End Property


    Public Property CatalogsDefinitions As IEnumerable(Of ICatalogDefinition) Implements IEtlProject.CatalogsDefinitions
    Private _Catalogs As IEnumerable(Of ICommonCatalog)
    ''' <summary>
    ''' Deserializes each definition lazily and drops those that fail. The result is cached only
    ''' when every definition succeeded. For example, with three definitions of which one fails, two
    ''' catalogs are returned, the cache stays Nothing, and the next access tries all three again.
    ''' </summary>
    Public ReadOnly Property Catalogs As IEnumerable(Of ICommonCatalog) Implements IMultiCatalogModel.Catalogs
        Get
            If _Catalogs Is Nothing Then
                Dim query = CatalogsDefinitions.EmptyIfNull.Select(Function(catDef) catDef.TrySydadexDeserializeCatalog).SkipNulls.ToList()
                If query.Count <> CatalogsDefinitions.EmptyIfNull.Count Then Return query
                _Catalogs = query
            End If
            Return _Catalogs
        End Get
    End Property

    ''' <summary>
    ''' Clears the cache and each table's catalog references, so the next Catalogs access rebuilds
    ''' everything from CatalogsDefinitions.
    ''' </summary>
    Public Sub ForgetCatalogs()
        _Catalogs = Nothing
        AllTables().ForEach(Sub(t) t.ForgetCatalogReferences())
    End Sub

    ''' <summary>
    ''' The path is relative to Carpeta. CopyDefaultProject uses the same default when it creates
    ''' the folder for a new project.
    ''' </summary>
    Public Property JobsFolderPath As String = DefaultJobsFolderPath Implements IEtlProject.JobsFolderPath
    Private Const DefaultJobsFolderPath As String = "Jobs"

    Public Property ProceduresViewMode As ProceduresViewMode = ProceduresViewMode.ByConnection

    Public ReadOnly Property JobsDirectory As DirectoryInfo
        Get
            Return Carpeta.CombineDirectory(JobsFolderPath)
        End Get
    End Property
    ''' <summary>
    ''' Lists only the top level of JobsDirectory. Job files are grouped by extension in reverse
    ''' alphabetical order, then sorted by name.
    ''' </summary>
    Public ReadOnly Property JobFiles As IEnumerable(Of FileInfo)
        Get
            Dim files = JobsDirectory.GetFiles().
                Where(Function(f) f.IsJobFile).
                OrderByDescending(Function(f) f.FileExtension).
                ThenBy(Function(f) f.Name)

            Return files
        End Get
    End Property

    Public Event ConnectionChanged As ProjectConnectionChangedEventHandler Implements ICloneStorage.ConnectionChanged
    Public Property CurrentConnectionName As String Implements IEtlProject.CurrentConnectionName

    ''' <summary>
    ''' Only the name is stored. The getter resolves it against Environment on every access, so
    ''' replacing or renaming connections changes the result, and the result is Nothing when there
    ''' is no Environment.
    ''' </summary>
    Public Property CurrentConnection As IDataSource
        Get
            Return Environment?.GetConnectionByName(CurrentConnectionName)
        End Get
        Set(value As IDataSource)
            ' The event arguments are built before the name changes, so they carry both the new
            ' connection and the one it replaces.
            Dim args As New ProjectConnectionChangedEventArgs(value, CurrentConnection)
            CurrentConnectionName = If(value Is Nothing, Nothing, value.Name)
            RaiseEvent ConnectionChanged(Me, args)
        End Set
    End Property

    Public ReadOnly Property NombreCompleto As String
        Get
            Return Carpeta.FullName
        End Get
    End Property

    ''' <summary>
    ''' A SQL Server connection that has a database name contributes the key ConnectionDatabaseName
    ''' first. The environment's replacements follow in their stored order. The result is a new list
    ''' on each call.
    ''' </summary>
    Public Function ActiveReplacements() As IEnumerable(Of Replacement) Implements ICloneStorage.ActiveReplacements
        Dim connectionDbName As String = CurrentConnection?.[TryCast](Of ValmeZo.DatasourceSqlServer)()?.DatabaseName
        Dim replacements As New List(Of Replacement)

        If connectionDbName IsNot Nothing Then
            Dim newVar As New Replacement() With {.Key = "ConnectionDatabaseName", .Value = connectionDbName}
            replacements.Add(newVar)
        End If

        replacements.AddRange((Environment?.Replacements).EmptyIfNull)
        Return replacements
    End Function

    Public Function GetFilesWithReferenceTo(name As String) As IEnumerable(Of SydadexFile)
        Dim documentos As IEnumerable(Of SydadexFile) = (From f In SydadexFiles Where f.ContieneReferenciaA(name)).OrderBy(Function(f) f.FileInfo.Name)
        Return From f In documentos
               Group f By groupName = f.FileInfo.FullName Into Group
               Select Group.First
    End Function

    ''' <summary>
    ''' Only checks that the code parses after replacements are applied. Nothing is executed. Any
    ''' exception becomes an error result carrying the exception's message.
    ''' </summary>
    Public Function CheckRenreVo(code As String) As ExecutionResult Implements ICloneStorage.CheckRenreVo
        Dim result As New ExecutionResult
        Try
            code.ApplyReplacements(ActiveReplacements()).ToStatements()
            result.Style = MessageStyle.Success
        Catch ex As Exception
            result.Style = MessageStyle.ErrorMessage
            result.Message = ex.Message
        End Try
        Return result
    End Function

    Public Function EsCodigoRenreVoValido(codigo As String) As Boolean
        Return CheckRenreVo(codigo).Style = MessageStyle.Success
    End Function

    Public Function Transpile(renreVo As String) As IEnumerable(Of String) Implements ICloneStorage.Transpile
        Return Transpile(renreVo, True, Nothing)
    End Function

    ''' <summary>
    ''' As an iterator, this method does nothing until it is enumerated. Empty code yields no lines.
    ''' A single engine context is built per enumeration and shared by all statements, and each
    ''' statement's lines are yielded in order.
    ''' </summary>
    Public Iterator Function Transpile(renreVo As String, useCurrentEnvironment As Boolean, ds As IDataSource) As IEnumerable(Of String)
        If renreVo.IsEmptyCode Then Return
        Dim engine As EngineContext = CreateEngineContext(useCurrentEnvironment, ds)
        For Each statement In GetStatements(renreVo)
            For Each line In statement.Transpile(engine)
                Yield line
            Next
        Next
    End Function

    Public Function GetStatements(renreVo As String, Optional sourceLocation As FileLocation = Nothing) As IEnumerable(Of IStatement) _
        Implements ICloneStorage.GetStatements, IEtlProject.GetStatements
        Return renreVo.ToStatements(sourceLocation)
    End Function

    ''' <summary>
    ''' The fold applies each replacement in sequence, case-insensitively. For example,
    ''' ConnectionDatabaseName with the value Sales turns "USE connectiondatabasename" into "USE
    ''' Sales". The list holds the active replacements twice, so a value that introduces a key
    ''' handled earlier in the first pass is still replaced in the second.
    ''' </summary>
    Public Function TratarCodigoSinDefiniciones(codigo As String) As String
        Dim allReplacements = ActiveReplacements.Concat(ActiveReplacements()).ToList()
        Return allReplacements.Aggregate(codigo, Function(current As String, var As Replacement) ValmeZo.ExtensionesParaTranspilar.ReplaceCaseInsensitive(current, var.Key, var.Value))
    End Function

    Public Function CreateEngineContext() As EngineContext Implements ICloneStorage.CreateEngineContext
        Return CreateEngineContext(True, Nothing)
    End Function

    Public Function CreateEngineContext(ds As IDataSource) As EngineContext
        Return CreateEngineContext(False, ds)
    End Function

    ''' <summary>
    ''' Requires EtlConfig to be set, because it is dereferenced directly. Declarations are read
    ''' into the context before the connection is assigned.
    ''' </summary>
    Private Function CreateEngineContext(useCurrentEnvironment As Boolean, ds As IDataSource) As EngineContext
        Dim result As EngineContext = ValmeZo.EngineContext.Default
        result.NorterenId = EtlConfig.Norteren?.NorterenId
        result.NorterenToken = EtlConfig.Norteren?.NorterenToken
        ReadDeclarations(result)
        result.EtlOptions = DirectCast((EtlConfig.EtlOptions), IEtlOptions)
        result.MaxRows = MaxRowsEfectivo
        result.Catalogs = Catalogs
        result.ProjectConfig = Carpeta.ProjectConfig

        ' The current-environment variant also records the connection name as EnvironmentName. The
        ' explicit-source variant leaves EnvironmentName unset.
        If useCurrentEnvironment Then
            result.Connection = CurrentConnection
            result.EnvironmentName = CurrentConnectionName
        Else
            result.Connection = ds
        End If

        ' Works on a JSON copy, so setting Replacements below does not alter the project's own
        ' Environment. When there is no environment, an empty one is used.
        Dim currentEnv = Environment?.JsonSerialize()?.JsonDeserializeEtlEnvironment(Me.ActualLocation())
        currentEnv = currentEnv.IfIsNull(New EtlEnvironment)
        currentEnv.Replacements = ActiveReplacements.ToList
        result.Environment = currentEnv

        ' Without a connection the dialect is the enum's default value.
        result.ParseOptions.SqlDialect = (result.Connection?.Dialect).GetValueOrDefault()
        Return result
    End Function

    ''' <summary>
    ''' Legacy list of environments. It is used only by MigrateOptions, which folds it into
    ''' Environment and sets it to Nothing.
    ''' </summary>
    Private Property Environments As List(Of IEnvironmentOld) Implements IEtlProject.Environments
        Get
            Return _EnvironmentsOld
        End Get
        Set(value As List(Of IEnvironmentOld))
            _EnvironmentsOld = value
        End Set
    End Property
    Private _EnvironmentsOld As List(Of IEnvironmentOld)

    Public Property Environment As EtlEnvironment Implements IEtlProject.Environment
    Public ReadOnly Property AvailableFileStoresNames As IEnumerable(Of String) Implements IEtlProject.AvailableFileStoresNames
        Get
            Return (Environment?.FileStores).EmptyIfNull().Select(Function(fs) fs.Name).ToList
        End Get
    End Property

    Public ReadOnly Property Connections As List(Of IDataSource) Implements IEtlProject.Connections
        Get
            Return Environment?.Connections
        End Get
    End Property

    ''' <summary>
    ''' Zero or a negative value means no limit. For example, MaxRows = 0 gives MaxRowsEfectivo =
    ''' Nothing, and 500 gives 500.
    ''' </summary>
    Public Property MaxRows As Integer = 100000 Implements IEtlProject.MaxRows
    Public ReadOnly Property MaxRowsEfectivo As Integer?
        Get
            Return If(MaxRows > 0, MaxRows, CType(Nothing, Integer?))
        End Get
    End Property

    Public Property EtlConfig As EtlConfig

    Public Property EtlOptions As IEtlOptions Implements IEtlProject.EtlOptions

    Public Property Reports As IEnumerable(Of IEtlReport) Implements IEtlProject.Reports

    Public Event TableFilterChanged(sender As Object, e As EventArgs)

    Public Property AllowSaveWithErrors As Boolean Implements IEtlProject.AllowSaveWithErrors

    ''' <summary>
    ''' Blank or whitespace input reads back as "*", and any other value reads back trimmed. The
    ''' setter compares effective values, so changing "*" to "  " raises no event. Setting Nothing
    ''' makes the Trim call in the getter throw.
    ''' </summary>
    Public Property TableFilter As String Implements IEtlProject.TableFilter
        Get
            Return If(_TableFilter.Trim() <> String.Empty, _TableFilter.Trim(), "*")
        End Get
        Set(value As String)
            Dim origValue = TableFilter
            _TableFilter = value
            If origValue <> TableFilter Then
                RaiseEvent TableFilterChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    Private _TableFilter As String = "*"

    ''' <summary>
    ''' Set by ClearResources. Once it is set, RaiseProjectFilesChanged neither raises the event nor
    ''' saves.
    ''' </summary>
    Dim Closed As Boolean = False

    ''' <summary>
    ''' Stops and drops every file watcher, empties the exclusion and file lists, and stops the
    ''' project watcher. No save follows, because Closed is set.
    ''' </summary>
    Public Sub ClearResources()
        For Each proyectFile In SydadexFiles
            proyectFile.FileWatcher.Desactivate()
            proyectFile.FileWatcher = Nothing
        Next
        Me.ExcludedFiles.Clear()
        _ProjectFiles.Clear()
        Me.FileWatcher.Desactivate()
        Closed = True
    End Sub

    Public Event ProjectFilesChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Listeners run before the save, so changes they make to the project are included in what is
    ''' saved.
    ''' </summary>
    Public Sub RaiseProjectFilesChanged()
        If Not Closed Then
            RaiseEvent ProjectFilesChanged(Me, EventArgs.Empty)
            Me.TrySave()
        End If

    End Sub

    Public Event InstructionsChanged(sender As Proyecto, e As EventArgs)

    ''' <summary>
    ''' Watches the project file. It is configured in Read and paused around saves and around change
    ''' notifications.
    ''' </summary>
    Public ReadOnly FileWatcher As FileSystemWatcher = New FileSystemWatcher

    ''' <summary>
    ''' The watcher is paused while listeners run, so a save or reload they trigger does not
    ''' re-enter this handler. It is reactivated afterwards.
    ''' </summary>
    Private Sub OnProjectExternalyModified(sender As Object, e As FileSystemEventArgs)
        FileWatcher.Desactivate
        RaiseExternalyModified()
        FileWatcher.Activate()
    End Sub
    Public Event ExternalyModified(sender As Object, e As EventArgs)
    Private Sub RaiseExternalyModified()
        RaiseEvent ExternalyModified(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Schema names come from the files, deduplicated without regard to case and sorted. New Schema
    ''' objects are created on every enumeration.
    ''' </summary>
    Public ReadOnly Property Schemas As IEnumerable(Of Schema)
        Get
            Dim schemaNames As IEnumerable(Of String) = SydadexFiles.Where(Function(f) f.SchemaName IsNot Nothing) _
                                                                  .Select(Function(f) f.SchemaName).DistinctCaseInsensitive() _
                                                                  .OrderBy(Function(name) name)
            Return schemaNames.Select(Function(name) New Schema(Me, name))

        End Get

    End Property

    Public Property IsProceduresViewVisible As Boolean = True Implements IEtlProject.IsProceduresViewVisible
    Public Property IsSourceViewVisible As Boolean = False Implements IEtlProject.IsSourceViewVisible
    Public Property IsOthersViewVisible As Boolean = False Implements IEtlProject.IsOthersViewVisible
    Public Property IsJobViewVisible As Boolean = False Implements IEtlProject.IsJobViewVisible
    <Obsolete> Private Property LoadsLogQuery As IQueryStatement Implements IEtlProject.LoadsLogQuery

    ''' <summary>
    ''' Returns the owning file only when a table or view with the name already exists. Every other
    ''' path ends in NotImplementedException.
    ''' </summary>
    Public Function ImportarTabla(name As String) As SydadexFile
        Dim existente As StatementInfo = FindTableOrViewByName(name)
        If existente IsNot Nothing Then
            Return existente.SydadexFile
        End If
        Dim definicion As StatementInfo = BuscarTabla(name)
        If definicion Is Nothing Then
            definicion = BuscarVista(name)
        End If
        If definicion IsNot Nothing Then
            Dim archivo As FileInfo = definicion.SydadexFile.FileInfo
        Else
            Dim archivo As FileInfo = Carpeta.Combine(name)
        End If

        Throw New NotImplementedException

    End Function

    ''' <summary>
    ''' Records the relative path and saves through RaiseProjectFilesChanged. The file stays in
    ''' SydadexFiles until the list is rebuilt by CreateSydadexFiles.
    ''' </summary>
    Public Sub ExcludeFile(subjectFile As SydadexFile)
        If ExcludedFiles.Contains(subjectFile.FilePath) Then Exit Sub
        ExcludedFiles.Add(subjectFile.FilePath)
        RaiseProjectFilesChanged()
    End Sub

    ''' <summary>
    ''' Removes any exclusion for the file's path, then adds a new SydadexFile to the list.
    ''' </summary>
    Public Function IncludeFile([file] As FileInfo) As SydadexFile
        Dim nueva = New SydadexFile(Me, [file])
        If ExcludedFiles.Contains(nueva.FilePath) Then
            ExcludedFiles.Remove(nueva.FilePath)
        End If
        ' The list is re-sorted so an included file sits where CreateSydadexFiles would have put
        ' it.
        _ProjectFiles = SortedCronofiles(_ProjectFiles.ConcatOne(nueva)).ToList
        RaiseProjectFilesChanged()
        Me.TrySave()
        Return nueva
    End Function


    ''' <summary>
    ''' Legacy declaration list, copied into EtlConfig.DeclarationLocations by MigrateOptions.
    ''' </summary>
    Private Property DeclareLocations As IEnumerable(Of String) Implements IEtlProject.DeclareLocations

    Public ReadOnly Property DeclarationLocations As IEnumerable(Of String)
        Get
            Return EtlConfig?.DeclarationLocations
        End Get
    End Property

    ''' <summary>
    ''' Requires EtlConfig to be set. The path is appended without a duplicate check and is later
    ''' resolved by AllDeclarationLocations.
    ''' </summary>
    Public Sub AddDeclarationFile(relativePath As String)
        EtlConfig.DeclarationLocations = DeclarationLocations.EmptyIfNull.ConcatOne(relativePath).ToList
    End Sub

    ''' <summary>
    ''' Builds a full engine context on every access, which reads every declaration file.
    ''' </summary>
    Public ReadOnly Property HasDbLoggerDeclared As Boolean _
        Implements IEtlProject.HasDbLoggerDeclared
        Get
            Return CreateEngineContext.HasDbLoggerDeclared
        End Get
    End Property

    ''' <summary>
    ''' File declarations are saved into the engine first and session declarations last. Any failure
    ''' reading a file is rethrown as a SydadexException that names the file's location.
    ''' </summary>
    Private Sub ReadDeclarations(engine As EngineContext)

        For Each declarationLocation In AllDeclarationLocations()
            Try
                ReadDeclarations(declarationLocation, engine)
            Catch ex As Exception
                Throw New SydadexException(String.Format(ValmeZo.Language.Literals.UnexpectedProblemReadingDeclarationsFileParameterBetweenParentheses, declarationLocation.Localizator), ex, False)
            End Try

        Next

        For Each statement In SessionDeclarationsStatements.EmptyIfNull
            statement.SaveVirtualStatement(engine)
        Next

    End Sub

    ''' <summary>
    ''' The text is parsed as soon as it is set, and text that yields no statements stores Nothing.
    ''' The text is assigned before parsing, so if ToStatements throws, the new text is kept while
    ''' the previous statements remain.
    ''' </summary>
    Public Property SessionDeclarations As String Implements IEtlProject.SessionDeclarations
        Get
            Return _SessionDeclarations
        End Get
        Set(value As String)
            _SessionDeclarations = value
            _SessionDeclarationsStatements = If(value IsNot Nothing, value.ToStatements().NullIfEmpty, Nothing)
        End Set
    End Property
    Private _SessionDeclarations As String


    Public ReadOnly Property SessionDeclarationsStatements As IEnumerable(Of IStatement) Implements ICloneStorage.SessionDeclarationsStatements
    Public ReadOnly Property HasSessionDeclarations As Boolean
        Get
            Return Not SessionDeclarationsStatements.IsNullOrEmpty
        End Get
    End Property

    ''' <summary>
    ''' A missing file is logged as an error instead of thrown. An encrypted file that cannot be
    ''' read yields Nothing from ReadSqlFile and is skipped silently.
    ''' </summary>
    Private Sub ReadDeclarations(location As FileLocation, engine As EngineContext)
        If Not location.Exists() Then
            engine.Logger.WriteError(String.Format(ValmeZo.Language.Literals.TheDeclarationFileParameterBetweenQuotesDoesNotExist, location))
            Exit Sub
        End If

        Dim fileContent As String = ReadSqlFile(location)

        If fileContent IsNot Nothing Then

            For Each statement In fileContent.ToStatements
                statement.SaveVirtualStatement(engine)
            Next
        End If
    End Sub

    ''' <summary>
    ''' There are three outcomes. Plain text is returned and any stored password is deleted. Text
    ''' encrypted without a password is decrypted, and the stored password is deleted. Otherwise a
    ''' stored password is required for TryDecrypt, and without one the result is Nothing.
    ''' </summary>
    Public Function ReadSqlFile(location As FileLocation) As String
        Dim fileContent As String = location.ReadAllText()
        If Not fileContent.IsEncrypted() Then
            PasswordManager.DeletePassword(location)
            Return fileContent
        End If

        ' The encrypted content is joined into one line before the password checks run.
        fileContent = fileContent.RemoveYamlJoinAllLines

        If fileContent.IsEncryptedWithoutPassword Then
            fileContent = fileContent.Decrypt()
            PasswordManager.DeletePassword(location)
            Return fileContent
        End If

        Dim password As FilePasword = PasswordManager.GetPassword(location)
        If password IsNot Nothing Then
            Return fileContent.TryDecrypt(password.Password)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Pauses the project watcher so this save is not reported as an external change. It also drops
    ''' exclusions whose files no longer exist on disk, iterating over a copy so that entries can be
    ''' removed during the loop.
    ''' </summary>
    Private Sub OnBeforeSave() Implements ISaveable.OnBeforeSave
        FileWatcher.Desactivate()

        For Each pFile In ExcludedFiles.ToList
            Dim f = Carpeta.Combine(pFile)
            If Not f.Exists Then
                ExcludedFiles.Remove(pFile)
            End If
        Next

    End Sub

    Public Sub OnAfterSave() Implements ISaveable.OnAfterSave
        FileWatcher.Activate()
    End Sub

    Private _PasswordManager As PasswordManager
    ''' <summary>
    ''' Created on first access and bound to this project's secret file and folder.
    ''' </summary>
    Public ReadOnly Property PasswordManager As PasswordManager
        Get
            If _PasswordManager Is Nothing Then
                _PasswordManager = New PasswordManager(SecretFile, Carpeta.ToDirectoryLocation)
            End If
            Return _PasswordManager
        End Get
    End Property

    Private ReadOnly Property SecretFile As FileInfo
        Get
            ' Inside a Git repository the secret file is keyed by the name of the Git directory;
            ' otherwise it is keyed by the project folder's name.
            Dim projectName = If(Carpeta.IsGitDirectory(), Carpeta.GitDirectory().Name, Carpeta.Name)
            Return SydadexDirectories.SecretsDirectory.Combine(String.Format("{0}/secret.txt", projectName))
        End Get
    End Property

    ''' <summary>
    ''' A non-null EtlOptions marks the old format. Its options, Norteren values and declaration
    ''' locations move into a new EtlConfig. For example, legacy environments "Dev" (the default)
    ''' and "Prod" become one environment with connections renamed "Dev" and "Prod", their
    ''' replacements merged, and DefaultConnectionName set to "Dev". The legacy fields are then
    ''' cleared and the project is saved.
    ''' </summary>
    Private Sub MigrateOptions()
        If EtlOptions Is Nothing Then Exit Sub
        EtlConfig = New EtlConfig() With {.EtlOptions = EtlOptions,
                                          .Norteren = New EtlProjectNorterenConfig() With {.NorterenId = NorterenId, .NorterenToken = NorterenToken},
                                          .DeclarationLocations = DeclareLocations}
        If Environments IsNot Nothing Then
            Dim defaultEnv = Environments.FirstOrDefault(Function(env) env.IsDefault)
            Environments.ForEach(Sub(env) env.Datasource.Name = env.Name)
            Dim newEnvironment As EtlEnvironment = New EtlEnvironment() With {
                    .DefaultConnectionName = defaultEnv?.Name,
                    .Replacements = Environments.SelectMany(Function(env) env.Replacements.EmptyIfNull()).Cast(Of Replacement)().ToList(),
                    .Connections = Environments.Select(Function(env) env.Datasource).ToList()
                }

            newEnvironment.Name = "Default"
            Environment = newEnvironment
            Environments = Nothing
        End If
        EtlOptions = Nothing
        NorterenId = Nothing
        NorterenToken = Nothing
        TrySave()
    End Sub

    Public Function CanSave() As Boolean Implements ICustomSaveable.CanSave
        Return True
    End Function
    ''' <summary>
    ''' Writes the project file first, then creates the config folder, which must exist before
    ''' config.jsonc and environment.jsonc are written into it.
    ''' </summary>
    Public Sub CustomSave() Implements ICustomSaveable.CustomSave


        SaveLocation.WriteText(FileContent())
        ConfigDirectory.CreateIfNotExists()
        ConfigFile.WriteText(EtlConfig.JsonSerialize())
        EnvironmentFile.WriteText(Environment.JsonSerialize())

    End Sub

    ''' <summary>
    ''' Each relative path is combined with the project file's location when enumerated. This is
    ''' lazy, so changes to DeclarationLocations made before enumeration are included.
    ''' </summary>
    Private Iterator Function AllDeclarationLocations() As IEnumerable(Of FileLocation)
        Dim projectLocation As FileLocation = SaveLocation
        For Each relativePath As String In DeclarationLocations.EmptyIfNull
            Yield projectLocation.Combine(relativePath)
        Next
    End Function
End Class
