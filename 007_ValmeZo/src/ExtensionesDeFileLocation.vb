' Extension methods over file and directory locations build an engine context from a project
' folder, read display, markdown, CSV, environment and action files, and resolve relative paths.
' EngineContext is the main path. It starts from a default context and fills catalogs from the
' project file when one is present. If the configuration folder exists, it then loads options,
' credentials, special tables, declared statements and the default environment into that same
' context object. LoadVirtualStatements writes into the context it is handed, so it runs after the
' context is created and before it is returned. Read failures are wrapped in CronoException with
' localized messages.
Imports Sydadex.Sql

Public Module ExtensionesDeFileLocation
#Region "Read"

    <Runtime.CompilerServices.Extension>
    Public Function EngineContext(location As FileLocation) As EngineContext
        ' Delegates to the directory overload with the file's root, so a file anywhere in a
        ' project gets the context of its root folder; a null location passes Nothing and gets the
        ' default context.
        Return EngineContext(location?.Root)
    End Function

    ''' <summary>
    ''' Starts from the default context and layers on what the folder provides: the project file,
    ''' then the project's configuration folder (.sydadex). A null location yields the default context unchanged.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function EngineContext(dirLocation As IDirectoryLocation, Optional parsed As ProjectParseResult = Nothing) As EngineContext
        Dim toret = Global.ValmeZo.EngineContext.Default()
        ' IfExists turns a missing project file into Nothing, so the whole catalog section is
        ' skipped instead of failing on a read.
        Dim projectFile = dirLocation?.Combine(Files.ProjectFileName).IfExists()
        If projectFile IsNot Nothing Then
            Dim text = projectFile.ReadAllText()
            ' Project configuration is loaded only for folders backed by a real directory; other
            ' IDirectoryLocation implementations leave ProjectConfig as the default context set
            ' it.
            Dim di = TryCast(dirLocation, DirectoryInfoLocation)?.Directory
            If di IsNot Nothing Then
                toret.ProjectConfig = di.ProjectConfig()
            End If

            Dim catalogs = text.ReadProperty(Of IEnumerable(Of ICatalogDefinition))("CatalogsDefinitions")
            ' EmptyIfNull and NullIfEmpty normalise the property before and after each definition
            ' is deserialized into a catalog.
            toret.Catalogs = catalogs _
                .EmptyIfNull _
                .Select(Function(def) def.SydadexDeserializeCatalog) _
                .ToList _
                .NullIfEmpty
        End If

        ' This block is independent of the project file. Settings, declared statements and
        ' environment load whenever ".sydadex" exists, even if "Sydadex.etlproj" is absent.
        Dim overrideEnvironmentDir = dirLocation?.CombineDirectory(EtlConfig.ETL_CONFIG_DIRECTORY_NAME)
        ' Exists is reached through a null-conditional call, so a null directory location gives a
        ' nullable Nothing, which If treats as false and the block is skipped.
        If overrideEnvironmentDir?.Exists Then
            ' The configuration is read from the base folder passed in, not from the subfolder
            ' just tested.
            Dim fullConfig = EtlConfig.ReadFullEtlConfig(dirLocation)
            Dim cfg = fullConfig.EtlConfig
            ' Each value goes through null-conditional access, so a configuration without
            ' EtlConfig or without a Norteren section sets these fields to Nothing while
            ' statements and environment still load.
            toret.EtlOptions = cfg?.EtlOptions
            toret.NorterenId = cfg?.Norteren?.NorterenId
            toret.NorterenToken = cfg?.Norteren?.NorterenToken
            toret.SpecialTables = cfg?.SpecialTables

            ' Statements are loaded before the environment is assigned; when a parsed result is
            ' supplied, files it already holds are not read again.
            LoadVirtualStatements(dirLocation, cfg?.DeclarationLocations, toret, parsed)

            Dim environment = fullConfig.DefaultEnvironment
            toret.Environment = environment
            ' Interpolating Nothing gives an empty string, so environment "Dev" with connection
            ' "Main" yields "Dev - Main", and no default environment yields " - ".
            toret.EnvironmentName = $"{environment?.Name} - {environment?.DefaultConnection?.Name}"
            toret.Connection = environment?.DefaultConnection
        End If

        Return toret
    End Function

    ''' <summary>
    ''' Resolves each declared path against the base folder and takes its statements from the
    ''' pre-parsed project result or else by reading and parsing the file, then saves every
    ''' statement into the engine context. A null list of paths does nothing. Any failure in any
    ''' file stops the whole load and is rethrown as a CronoException that keeps the original as its
    ''' inner exception.
    ''' </summary>
    Private Sub LoadVirtualStatements(baseLocation As IDirectoryLocation, relativeLocations As IEnumerable(Of String), engine As EngineContext, parsed As ProjectParseResult)
        Try
            For Each relativeLocation In relativeLocations.EmptyIfNull
                Dim currentDir = baseLocation
                Dim location = baseLocation.Combine(relativeLocation, currentDir)
                ' The file is read only when there is no parsed result, the location is not a
                ' FileInfoLocation, or StatementsOf returns Nothing.
                Dim statements = If(
                    parsed?.StatementsOf(TryCast(location, FileInfoLocation)?.File),
                    location.ReadAllText().ToStatements)

                For Each statement In statements
                    statement.SaveVirtualStatement(engine)
                Next
            Next
        Catch ex As Exception
            Throw New CronoException(Language.Literals.AnUnforeseenProblemHasOccurredWhileReadingTheProjectStatements, ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for files without the display extension and throws for a missing display
    ''' file. Otherwise it deserializes the file as an IDisplaySource and builds the display with
    ''' the given options and context; if deserialization gives Nothing, the null-conditional call
    ''' returns Nothing too.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ReadDisplay(displayFile As FileLocation,
                                opt As MarkdownOptions,
                                engine As EngineContext) As IDisplay

        ' The null check comes first because the extension test below dereferences the file.
        NotExpectedException.AssertNotNullReference(displayFile, NameOf(displayFile))
        If displayFile.FileExtension <> FileExtensions.display Then Return Nothing

        If Not displayFile.Exists Then Throw New CronoException(String.Format(Language.Literals.TheFileDoesNotExistsParameterBetweenParentheses, displayFile.Localizator))

        Return displayFile _
            .TrySydadexDeserialize(Of IDisplaySource) _
            ?.GetDisplay(opt, engine)

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function NiceMarkdownTransform(file As FileLocation, engine As EngineContext) As XDocument
        Return NiceMarkdownTransform(file, file.Root, engine)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function NiceMarkdownTransform(file As FileLocation, root As IDirectoryLocation, engine As EngineContext) As XDocument
        ' The YAML front matter is stripped before the markdown transform, and the file and root
        ' go along to resolve its references.
        Return file.ReadAllText.RemoveYamlHeader.NiceMarkdownTransform(file, root, engine)
    End Function

#End Region

    <Runtime.CompilerServices.Extension>
    Public Function Combine(originalLocation As FileLocation, relativeUrl As String, Optional root As IDirectoryLocation = Nothing) As FileLocation
        ' The relative URL resolves against the file's parent folder, while the root defaults to
        ' the file's own root when none is given.
        root = If(root, originalLocation?.Root)
        Return (originalLocation?.ParentDirectory).Combine(relativeUrl, root)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IfExists(file As FileLocation) As FileLocation
        Return If(file IsNot Nothing AndAlso file.Exists, file, Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Readme(ByVal dir As IDirectoryLocation) As FileLocation
        Return dir.Combine("README.md")
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsReadme(file As FileLocation) As Boolean
        Return file.IsMarkdown AndAlso file.Name.EsEquivalente("README.md")
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsMarkdown(ByVal md As FileLocation) As Boolean
        Return (md IsNot Nothing) AndAlso md.FileExtension = FileExtensions.md
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MarkdownH1(md As FileLocation) As String
        Return If(md.IsMarkdown, md.ReadContentWithoutYaml.MarkdownH1, Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToMarkdownLink(ByVal file As FileLocation, rootDirectory As IDirectoryLocation, Optional isSection As Boolean = False) As String
        ' With isSection the caption is the fixed word SECTION instead of the file name; the
        ' target is the path relative to rootDirectory, URL-encoded, so a space in a name becomes
        ' %20.
        Dim caption As String = If(isSection, "SECTION", file.Name)

        Return $"![{caption}]({file.RelativePathFromRoot(rootDirectory).UrlPathEncode})"
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function YamlDeserialize(Of T)(file As FileLocation) As T
        ' A file without front matter returns the default of T (Nothing for reference types)
        ' instead of deserializing an empty header.
        Dim yaml = file.YamlHeader.NullIfEmpty
        If yaml Is Nothing Then Return Nothing

        Dim dict As New YamlDictionary(yaml)
        Return dict.YamlDeserialize(Of T)
    End Function

    ''' <summary>
    ''' Picks the action by file kind in a fixed order: markdown mail, then .bat, then .cmd, then
    ''' any other file deserialized from its body. In that last case, YAML front matter, if present,
    ''' is read as an audit definition and the action is wrapped in an AuditableAction; without
    ''' front matter the bare action is returned.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function CronoDeserializeAction(location As FileLocation) As EngineAction
        Dim file = TryCast(location, FileInfoLocation)?.File

        If location Is Nothing Then Return Nothing

        If location.IsMarkdownMail Then Return New SendMarkdownMailAction(location)
        If file.IsBatFile Then Return New ShellCommandAction With {.Executable = file}

        If file.IsCmdFile Then
            ' The cmd action type is looked up at run time from IExecuteCmdAction; when
            ' ConcreteType finds none, the action cannot be built and the localized exception is
            ' thrown.
            Dim t = GetType(IExecuteCmdAction).ConcreteType()
            If t Is Nothing Then Throw New CronoException(Language.Literals.TheCmdActionsCanOnlyBeExecutedFromTheCronoConsole)

            Return CType(t.InvokeConstructor(file), EngineAction)
        End If


        Dim content = location.ReadText
        Dim yamlContent = content.RemoveYamlHeader()
        Dim yaml = content.YamlHeader.NullIfEmpty()
        ' The body without the header is deserialized, with the location passed along; the header
        ' is parsed separately below.
        Dim toret = yamlContent.SydadexDeserialize(Of EngineAction)(location)
        If yaml Is Nothing Then Return toret

        Dim dict As New YamlDictionary(yaml)
        Dim audit = dict.YamlDeserialize(Of AuditDefinition)()

        Return New AuditableAction(toret, audit)

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function VerifyExistence(ByVal file As FileLocation) As FileLocation

        ' Separate messages distinguish a file whose existence check itself throws from one that
        ' simply does not exist; both surface as FileNotFoundException, and the file is returned
        ' for chaining.
        Dim exists As Boolean
        Try
            exists = file.Exists
        Catch ex As Exception
            Throw New IO.FileNotFoundException(Language.Literals.FileNotFoundOrNotAccessibleExceptionMessage & " " & file.Localizator)
        End Try
        If Not exists Then Throw New IO.FileNotFoundException(Language.Literals.FileNotExistsColon & " " & file.Localizator)

        Return file
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CsvToDataTable(ByVal file As FileLocation) As DataTable

        ' Only CSV files are accepted; any other file throws NotImplementedException.
        If Not file.IsCSV() Then Throw New NotImplementedException()

        Dim toret = file.ReadAllText.CsvToDataTable(True, Nothing)

        ' The table is named after the file name without extension, passed through ToIdentifier.
        toret.SetTableName(file.NameWithoutExtension.ToIdentifier)

        Return toret

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function JsonDeserializeEtlEnvironment(file As FileLocation) As EtlEnvironment
        Try
            ' The file travels with its text, and any failure is wrapped in a CronoException
            ' naming the file, with the original as its inner exception.
            Return file.ReadAllText.JsonDeserializeEtlEnvironment(file)
        Catch ex As Exception
            Throw New CronoException(String.Format(Language.Literals.AnUnexpectedProblemHasOccurredWhileReadingTheEnvironmentFileParameterBetweenParentheses, file.Localizator), ex, False)
        End Try
    End Function

End Module
