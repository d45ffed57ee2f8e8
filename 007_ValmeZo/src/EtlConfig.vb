Imports System.IO
Imports System.Text.Json.Serialization
Imports Sydadex.Sql
''' <summary>
''' Configuración de un proyecto ETL desde Common
''' </summary>
<JsonNamingPolicy("KebabCaseLower")>
Public Class EtlConfig

  Public Const ETL_CONFIG_DIRECTORY_NAME As String = ".sydadex"
  Public Const ETL_OPTIONS_FILE_NAME As String = "config.jsonc"
  Public Const ETL_ENVIRONMENTS_DIRECTORY_NAME = "environments"
  Public Const ETL_TEMP_DIRECTORY_NAME = "temp"

  Public Property EtlOptions As EtlOptions
  Public Property SpecialTables As SpecialTablesMappings
  Public Property Norteren As EtlProjectNorterenConfig

  Public Property DeclarationLocations As IEnumerable(Of String)
  Public Property Exclude As IEnumerable(Of String)

  ''' <summary>
  ''' Blank entries are dropped, and each remaining entry is trimmed with its forward slashes turned
  ''' into the platform separator. So " build/out " under C:\proj becomes C:\proj\build\out on
  ''' Windows.
  ''' </summary>
  Public Shared Function ExcludedDirectories(root As DirectoryInfo, exclude As IEnumerable(Of String)) As List(Of DirectoryInfo)

    Return exclude.EmptyIfNull.
      Where(Function(path) Not String.IsNullOrWhiteSpace(path)).
      Select(Function(path) New DirectoryInfo(IO.Path.Combine(root.FullName, path.Trim.Replace("/"c, IO.Path.DirectorySeparatorChar)))).
      ToList
  End Function

  ''' <summary>
  ''' Returns False with no change when dir is root itself, is not contained by root, or is already
  ''' contained by an existing exclusion; otherwise adds dir and returns True.
  ''' </summary>
  Public Function ExcludeDirectory(root As DirectoryInfo, dir As DirectoryInfo) As Boolean
    Dim exc = EtlConfig.ExcludedDirectories(root, Exclude)
    If dir.EsIgualA(root) OrElse
       (Not root.Contains(dir)) OrElse
       exc.Any(Function(e) e.Contains(dir)) Then
      Return False
    End If
    ' Existing exclusions that dir contains are dropped before dir is appended. Excluding out
    ' while out/bin is excluded therefore leaves just out.
    Me.Exclude = exc.Where(Function(e) Not dir.Contains(e)).Append(dir).
      Select(Function(e) ExcludePath(root, e)).ToList
    Return True
  End Function
  ''' <summary>
  ''' Only an exclusion that EsIgualA dir is removed; a parent exclusion that merely contains dir
  ''' stays, and the call returns False.
  ''' </summary>
  Public Function IncludeDirectory(root As DirectoryInfo, dir As DirectoryInfo) As Boolean

    Dim exc = EtlConfig.ExcludedDirectories(root, Exclude)
    If Not exc.Any(Function(e) e.EsIgualA(dir)) Then
      Return False
    Else
      Me.Exclude = exc.Where(Function(e) Not e.EsIgualA(dir)).Select(Function(e) ExcludePath(root, e)).ToList.NullIfEmpty
      Return True
    End If
  End Function

  Public Shared Function ExcludePath(root As DirectoryInfo, dir As DirectoryInfo) As String
    ' Always stores forward slashes, the reverse of the conversion in ExcludedDirectories, so the
    ' saved paths do not depend on the separator of the machine that wrote them.
    Return root.RelativePath(dir).Replace("\"c, "/"c)
  End Function

  ''' <summary>
  ''' Overwrites config.jsonc with the whole object; changes made by ExcludeDirectory or
  ''' IncludeDirectory reach disk only through this call.
  ''' </summary>
  Public Sub Save(projectDir As IDirectoryLocation)
    projectDir _
      .CombineDirectory(ETL_CONFIG_DIRECTORY_NAME) _
      .Combine(ETL_OPTIONS_FILE_NAME) _
      .WriteText(Me.JsonSerialize)
  End Sub

  ''' <summary>
  ''' Reads exclusions without an EtlConfig instance. A missing config.jsonc gives an empty list,
  ''' and a Nothing result from deserialization passes a null exclude list on.
  ''' </summary>
  Public Shared Function ReadExcludedDirectories(root As DirectoryInfo) As List(Of DirectoryInfo)

    Dim options = root.ToDirectoryLocation _
                      .CombineDirectory(EtlConfig.ETL_CONFIG_DIRECTORY_NAME) _
                      .Combine(EtlConfig.ETL_OPTIONS_FILE_NAME)
    If Not options.Exists Then
      Return New List(Of DirectoryInfo)
    End If
    Dim cfg = options.JsonDeserialize(Of EtlConfig)()
    Dim excluded = EtlConfig.ExcludedDirectories(root, cfg?.Exclude)
    Return excluded

  End Function

  Public Shared Function ProjectName(projectDir As IDirectoryLocation) As String
    ' This name keys the machine settings file, so reading and saving must derive it the same way.
    If projectDir.IsGitDirectory Then
      Return projectDir.GitDirectory.DirectoryName
    Else
      Return projectDir.DirectoryName
    End If

  End Function

  Public Const ETL_PROJECT_MACHINE_SETTINGS_FILE_NAME As String = "project-machine-settings.json"
  ''' <summary>
  ''' The per-machine file sits outside the project, in a folder named after the project under
  ''' MachineProjectsDirectory.
  ''' </summary>
  Public Shared Function ProjectMachineSettingsFile(projectName As String) As FileInfo
    Return SydadexDirectories.MachineProjectsDirectory _
     .CombineExistingDirectory(projectName) _
     .Combine(ETL_PROJECT_MACHINE_SETTINGS_FILE_NAME)
  End Function

  Public Shared Sub SaveDefaultEnvironmentName(projectFolder As IDirectoryLocation, environmentName As String)
    Try
      Dim projName = ProjectName(projectFolder)
      Dim settings As New EtlProjectMachineSettings With {.DefaultEnvironment = environmentName}
      ProjectMachineSettingsFile(projName).CreateDirectoryAndWriteText(settings.JsonSerialize)
    Catch e As Exception
      ' Errors propagate when input is interactive; with redirected input the exception goes to
      ' ExcepcionSilenciosa instead.
      If Not Console.IsInputRedirected Then
        Throw
      End If
      e.ExcepcionSilenciosa
    End Try
  End Sub


  ''' <summary>
  ''' For example, environment "prod" maps to .sydadex/environments/prod.jsonc.
  ''' </summary>
  Public Shared Function EnvironmentFile(projectDir As IDirectoryLocation, environmentName As String) As FileLocation
    ' The environment name becomes the file name without any change, so SaveEnvironment and the
    ' readers must use the same spelling.
    Return projectDir.
      CombineDirectory(EtlConfig.ETL_CONFIG_DIRECTORY_NAME).
      CombineDirectory(EtlConfig.ETL_ENVIRONMENTS_DIRECTORY_NAME).
       Combine(($"{environmentName}.jsonc").NoTranslate)
  End Function

  Public Shared Sub SaveEnvironment(projectDir As IDirectoryLocation, env As EtlEnvironment)
    Dim file = EnvironmentFile(projectDir, env.Name)
    ' The environments folder may not exist yet in a new project.
    file.ParentDirectory.CreateIfNotExists
    file.WriteText(env.JsonSerialize)
  End Sub
  Public Shared Function ReadFullEtlConfig(projectDir As IDirectoryLocation) As FullEtlConfig
    ' Uses the same ProjectName derivation as SaveDefaultEnvironmentName, so both reach the same
    ' settings file.
    Return EtlConfig.ReadFullEtlConfig(projectDir, ProjectName(projectDir))
  End Function
  Public Shared Function ReadFullEtlConfig(projectDir As IDirectoryLocation, projectName As String) As FullEtlConfig

    Dim cfg As New FullEtlConfig
    Dim etlDirectory = projectDir.CombineDirectory(EtlConfig.ETL_CONFIG_DIRECTORY_NAME)
    Dim options = etlDirectory.Combine(EtlConfig.ETL_OPTIONS_FILE_NAME)
    ' A missing config.jsonc leaves EtlConfig as Nothing rather than a default instance.
    If options.Exists Then
      cfg.EtlConfig = options.JsonDeserialize(Of EtlConfig)
    End If

    ' The ETL project (Sydadex.Etl's Proyecto) keeps its environment in .sydadex/environment.jsonc (and has no
    ' environments folder): one more file.
    Dim environmentsDirectory = etlDirectory.CombineDirectory(ETL_ENVIRONMENTS_DIRECTORY_NAME)
    Dim environmentFiles = If(environmentsDirectory.Exists, environmentsDirectory.GetFilesTopDirectory, Enumerable.Empty(Of FileLocation))
    Dim projectEnvironment = etlDirectory.Combine("environment.jsonc")
    ' environment.jsonc is placed after any files from the environments folder, which decides its
    ' order for DefaultEnvironment.
    If projectEnvironment.Exists Then environmentFiles = environmentFiles.Append(projectEnvironment)
    ' Files that deserialize to Nothing are left out by SkipNulls.
    cfg.Environments = environmentFiles.Select(Function(f) f.JsonDeserializeEtlEnvironment).SkipNulls.ToList
    ' With no usable files, a single environment named Default stands in, so DefaultEnvironment
    ' still has a result.
    If cfg.Environments.IsEmpty Then
      cfg.Environments = New EtlEnvironment() {EtlEnvironment.DefaultEmptyEnvironment}.ToList
    End If
    ' When TryJsonDeserialize yields Nothing, the null-conditional leaves DefaultEnvironmentName
    ' as Nothing.
    cfg.DefaultEnvironmentName = ProjectMachineSettingsFile(projectName).TryJsonDeserialize(Of EtlProjectMachineSettings)?.DefaultEnvironment
    Return cfg

  End Function

End Class

Public Class FullEtlConfig
  Public Property EtlConfig As EtlConfig
  Public Property Environments As IEnumerable(Of EtlEnvironment)
  Public Property DefaultEnvironmentName As String
  Public ReadOnly Property DefaultEnvironment As EtlEnvironment
    Get
      ' With no stored name the first environment wins. Otherwise the first whose name
      ' EsEquivalente the stored one wins; if none matches, such as a name left over from a
      ' deleted file, the first environment is used.
      Dim result = Environments.FirstOrDefault(
        Function(env) DefaultEnvironmentName.IsNullOrEmpty OrElse env.Name.EsEquivalente(DefaultEnvironmentName)
      )
      If result Is Nothing Then
        result = Environments?.FirstOrDefault
      End If
      Return result
    End Get
  End Property

End Class

<JsonNamingPolicy("KebabCaseLower")>
Public Class EtlEnvironment
  Implements IEtlEnvironment
  Public Property Name As String
  Public Property DefaultConnectionName As String Implements IEtlEnvironment.DefaultConnectionName

  <JsonIgnore>
  Public ReadOnly Property DefaultConnection As IDataSource
    Get
      ' A Nothing name gives Nothing; an unknown name throws KeyNotFoundException from
      ' GetConnectionByName.
      Return GetConnectionByName(DefaultConnectionName)
    End Get
  End Property

  <JsonIgnore>
  Public Property Connections As New List(Of IDataSource) Implements IEtlEnvironment.Connections

  ''' <summary>
  ''' Connections are written under the JSON key connections as DataSourceBase. Every stored
  ''' IDataSource must be a DataSourceBase, or the Cast fails during serialization.
  ''' </summary>
  <JsonInclude>
  <JsonPropertyName("connections")>
  Private Property SerializableConnections As IEnumerable(Of DataSourceBase)
    Get
      Return Connections.Cast(Of DataSourceBase)
    End Get
    Set(value As IEnumerable(Of DataSourceBase))
      ' A null JSON value leaves Connections as Nothing; GetConnectionByName then reports any name
      ' as missing.
      Me.Connections = value?.Cast(Of IDataSource).ToList
    End Set
  End Property

  Public Property Replacements As List(Of Replacement) Implements IEtlEnvironment.Replacements
  Public Property FileStores As List(Of FileStore)

  Public Property Credentials As List(Of IVendorCredentials)

  ''' <summary>
  ''' Exposes FileStores to the interface; assigning it requires every item to be a FileStore.
  ''' </summary>
  Private Property IEtlEnvironment_FileStores As IEnumerable(Of IFileStore) Implements IEtlEnvironment.FileStores
    Get
      Return Me.FileStores?.Cast(Of IFileStore)
    End Get
    Set(value As IEnumerable(Of IFileStore))
      Me.FileStores = value?.Cast(Of FileStore).ToList
    End Set
  End Property

  <JsonIgnore>
  Public Property ProjectDirectory As IDirectoryLocation
  ''' <summary>
  ''' Finds the connection by exact (=) name match, injects named credentials, then resolves a
  ''' DuckDB file path.
  ''' </summary>
  Public Function GetConnectionByName(name As String) As IDataSource
    If name Is Nothing Then
      Return Nothing
    End If
    Dim conn = Connections?.FirstOrDefault(Function(c) c.Name = name)
    If conn Is Nothing Then
      Throw New KeyNotFoundException(Language.Literals.TheParameterBetweenQuotesConnectionDoesNotExists.Inject(name))
    End If
    ' The stored connection keeps only its credentials name. A JSON clone receives the credentials
    ' and has CredentialsName cleared, so the returned copy does not ask for them again.
    If TypeOf conn Is IDataSourceWithExternalCredentials AndAlso conn.Cast(Of IDataSourceWithExternalCredentials).CredentialsName.IsNotNullOrEmpty Then
      Dim cnx = CType(conn.Cast(Of DataSourceBase).JsonClone, IDataSourceWithExternalCredentials)
      Dim creds = GetCredentialsByName(cnx.CredentialsName)
      cnx.SetCredentials(creds)
      cnx.CredentialsName = Nothing
      conn = CType(cnx, IDataSource)
    End If
    Return ResolveDuckDbFile(conn)

  End Function

  Public Function ResolveDuckDbFile(ds As IDataSource) As IDataSource
    Dim duck = TryCast(ds, DatasourceDuckDb)
    If duck Is Nothing OrElse duck.File.IsNullOrEmpty Then
      Return ds
    End If

    ' The file reference is resolved with an EngineContext bound to this environment.
    Dim location = duck.File.ToFileLocation(New EngineContext With {.Environment = Me})
    If location Is Nothing Then
      Return ds
    End If

    Dim file = TryCast(location, FileInfoLocation)?.File
    If file Is Nothing Then
      ' A location that is not a FileInfoLocation cannot serve as a local DuckDB file and throws.
      Throw New SydadexException(Language.Literals.TheFileParameterIsNotInAValidLocalLocationForDuckDb.Inject(duck.File))
    End If

    ' A path that already equals the resolved full path is returned without cloning.
    If file.FullName = duck.File Then
      Return ds
    End If

    ' The clone carries the absolute path, so the environment's own connection keeps its original
    ' File value.
    Dim jduck = duck.JsonClone
    jduck.File = file.FullName
    Return jduck

  End Function
  Public Function GetCredentialsByName(name As String) As IVendorCredentials
    If name.IsNullOrEmpty Then
      Return Nothing
    End If
    ' Names are matched with EsEquivalente, unlike connections, which use =. A null Credentials
    ' list acts as empty, so any non-empty name throws.
    Dim cred = Credentials.EmptyIfNull.FirstOrDefault(Function(c) c.Name.EsEquivalente(name))
    If cred Is Nothing Then
      Throw New KeyNotFoundException(Language.Literals.CredentialsNotFoundParameterBetweenQuotes.Inject(name))
    End If
    Return cred
  End Function
  Public Shared ReadOnly Property DefaultEmptyEnvironment As EtlEnvironment
    Get
      ' Each read builds a new instance, so callers cannot alter a shared default.
      Return New EtlEnvironment With {.Name = "Default"}
    End Get
  End Property


End Class

Public Class EtlProjectNorterenConfig
  Public Property NorterenId As String
  <JsonEncrypted>
  Public Property NorterenToken As String
End Class

<JsonNamingPolicy("KebabCaseLower")>
Public Class EtlProjectMachineSettings
  ''' <summary>
  ''' Written by SaveDefaultEnvironmentName and read back in ReadFullEtlConfig.
  ''' </summary>
  Public Property DefaultEnvironment As String
End Class
