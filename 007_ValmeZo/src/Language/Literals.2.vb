' Exposes localized interface text as read-only shared String properties of the partial Literals
' class, one property per message. Each getter passes a fixed key to ResourceManager.GetString
' together with the shared resourceCulture value, and returns whatever that call yields. The key
' always matches the property's own name. No property caches its result, so every read repeats the
' lookup and uses the value resourceCulture holds at that moment. Changing that shared culture
' therefore changes every later read without any other call. The properties keep no state of their
' own and can be read in any order.
Imports System.Globalization

Namespace Language

Partial Public Class Literals

    ''' <summary>
    ''' Pattern for every property below: the string literal passed as the key is spelled exactly
    ''' like the property name, and nothing here maps one to the other. If a property is renamed
    ''' without changing its literal, or the reverse, the code still compiles but the lookup no
    ''' longer follows the name callers see. Keep both in step when adding or renaming entries.
    ''' </summary>
    Public Shared ReadOnly Property ConcatenateTables As String
        Get
            ' Runs on every read, with no stored copy. If resourceCulture is reassigned between
            ' two reads, the second read looks the key up under the new culture.
            Return ResourceManager.GetString("ConcatenateTables", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is its own key, not ConcatenateTables with text appended. Editing the resource text of
    ''' one entry leaves the other untouched, so both entries must be maintained separately.
    ''' </summary>
    Public Shared ReadOnly Property ConcatenateTablesParenthesesParameterRecords As String
        Get
            Return ResourceManager.GetString("ConcatenateTablesParenthesesParameterRecords", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConditionalFormating As String
        Get
            Return ResourceManager.GetString("ConditionalFormating", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Configuration As String
        Get
            Return ResourceManager.GetString("Configuration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfigurationFolder As String
        Get
            Return ResourceManager.GetString("ConfigurationFolder", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' ConfigurationFolder and ConfigurationFolderColon are two independent lookups. The colon form
    ''' is not built from the plain form in this code, so each needs its own resource entry.
    ''' </summary>
    Public Shared ReadOnly Property ConfigurationFolderColon As String
        Get
            Return ResourceManager.GetString("ConfigurationFolderColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfigurationFolderContainsComputerConnectionsAndOtherInformation As String
        Get
            Return ResourceManager.GetString("ConfigurationFolderContainsComputerConnectionsAndOtherInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfigureConnection As String
        Get
            Return ResourceManager.GetString("ConfigureConnection", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key is used as it stands. Property and literal must change together if either is
    ''' renamed.
    ''' </summary>
    Public Shared ReadOnly Property ConfigureSydadexApiServer As String
        Get
            Return ResourceManager.GetString("ConfigureSydadexApiServer", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfigureOrderBy As String
        Get
            Return ResourceManager.GetString("ConfigureOrderBy", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfigureParameters As String
        Get
            Return ResourceManager.GetString("ConfigureParameters", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfigureTop As String
        Get
            Return ResourceManager.GetString("ConfigureTop", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConfirmPasswordColon As String
        Get
            Return ResourceManager.GetString("ConfirmPasswordColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectedUserColon As String
        Get
            Return ResourceManager.GetString("ConnectedUserColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Connection As String
        Get
            Return ResourceManager.GetString("Connection", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The same pair pattern as ConfigurationFolder: Connection and ConnectionColon read two
    ''' separate resource entries on each access.
    ''' </summary>
    Public Shared ReadOnly Property ConnectionColon As String
        Get
            Return ResourceManager.GetString("ConnectionColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionName As String
        Get
            Return ResourceManager.GetString("ConnectionName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionNotSpecified As String
        Get
            Return ResourceManager.GetString("ConnectionNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionProperties As String
        Get
            Return ResourceManager.GetString("ConnectionProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Connections As String
        Get
            Return ResourceManager.GetString("Connections", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Connections and ConnectionsColon follow the plural and colon pairing of the keys above. Each
    ''' is fetched independently, so a caller needing both triggers two lookups.
    ''' </summary>
    Public Shared ReadOnly Property ConnectionsColon As String
        Get
            Return ResourceManager.GetString("ConnectionsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionString As String
        Get
            Return ResourceManager.GetString("ConnectionString", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionToTheDatabase As String
        Get
            Return ResourceManager.GetString("ConnectionToTheDatabase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionWithGithubOAuthBetweenParentheses As String
        Get
            Return ResourceManager.GetString("ConnectionWithGithubOAuthBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConsoleOutputColon As String
        Get
            Return ResourceManager.GetString("ConsoleOutputColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Contains As String
        Get
            Return ResourceManager.GetString("Contains", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Content As String
        Get
            Return ResourceManager.GetString("Content", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ContentColon As String
        Get
            Return ResourceManager.GetString("ContentColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ContentPublishedInGithubRepository As String
        Get
            Return ResourceManager.GetString("ContentPublishedInGithubRepository", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConvertIntoIndicators As String
        Get
            Return ResourceManager.GetString("ConvertIntoIndicators", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConvertIntoKey As String
        Get
            Return ResourceManager.GetString("ConvertIntoKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConvertToIndicator As String
        Get
            Return ResourceManager.GetString("ConvertToIndicator", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Coordinates As String
        Get
            Return ResourceManager.GetString("Coordinates", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key is long and descriptive, and it is passed verbatim. Any change to the literal must
    ''' be mirrored in the resource entry, or the lookup will no longer find the same text.
    ''' </summary>
    Public Shared ReadOnly Property CopiedParameterFilesParenthesesParameterS As String
        Get
            Return ResourceManager.GetString("CopiedParameterFilesParenthesesParameterS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopiedParameterIntoParameter As String
        Get
            Return ResourceManager.GetString("CopiedParameterIntoParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Copy As String
        Get
            Return ResourceManager.GetString("Copy", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyAllTablesNames As String
        Get
            Return ResourceManager.GetString("CopyAllTablesNames", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyAsImage As String
        Get
            Return ResourceManager.GetString("CopyAsImage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyAsMarkdown As String
        Get
            Return ResourceManager.GetString("CopyAsMarkdown", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyAsService As String
        Get
            Return ResourceManager.GetString("CopyAsService", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyAsTable As String
        Get
            Return ResourceManager.GetString("CopyAsTable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyAsText As String
        Get
            Return ResourceManager.GetString("CopyAsText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyCell As String
        Get
            Return ResourceManager.GetString("CopyCell", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyCommand As String
        Get
            Return ResourceManager.GetString("CopyCommand", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CopyCommaSeparatedFieldList, CopyFieldList, CopyFieldsNames and
    ''' CopyFieldsSeparatedBySemicolon are four distinct keys. Nothing here derives one from
    ''' another, so changing the wording of one does not affect the rest.
    ''' </summary>
    Public Shared ReadOnly Property CopyCommaSeparatedFieldList As String
        Get
            Return ResourceManager.GetString("CopyCommaSeparatedFieldList", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyFieldList As String
        Get
            Return ResourceManager.GetString("CopyFieldList", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyFieldsNames As String
        Get
            Return ResourceManager.GetString("CopyFieldsNames", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyFieldsSeparatedBySemicolon As String
        Get
            Return ResourceManager.GetString("CopyFieldsSeparatedBySemicolon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyFileFullPath As String
        Get
            Return ResourceManager.GetString("CopyFileFullPath", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyFileName As String
        Get
            Return ResourceManager.GetString("CopyFileName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyFolderPath As String
        Get
            Return ResourceManager.GetString("CopyFolderPath", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyName As String
        Get
            Return ResourceManager.GetString("CopyName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyPanel As String
        Get
            Return ResourceManager.GetString("CopyPanel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyResult As String
        Get
            Return ResourceManager.GetString("CopyResult", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopySql As String
        Get
            Return ResourceManager.GetString("CopySql", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopySuggestedCreateTable As String
        Get
            Return ResourceManager.GetString("CopySuggestedCreateTable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyTablesNames As String
        Get
            Return ResourceManager.GetString("CopyTablesNames", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CopyText As String
        Get
            Return ResourceManager.GetString("CopyText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Correct As String
        Get
            Return ResourceManager.GetString("Correct", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CorrectElement As String
        Get
            Return ResourceManager.GetString("CorrectElement", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cosmic As String
        Get
            Return ResourceManager.GetString("Cosmic", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotAccessToParameter As String
        Get
            Return ResourceManager.GetString("CouldNotAccessToParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotAccessToRouteParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotAccessToRouteParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotAssignValue As String
        Get
            Return ResourceManager.GetString("CouldNotAssignValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotChangeRegistryValue As String
        Get
            Return ResourceManager.GetString("CouldNotChangeRegistryValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotCheckForUpdates As String
        Get
            Return ResourceManager.GetString("CouldNotCheckForUpdates", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotCheckIfAnUpdateOfParameterIsAvailableAtThisTime As String
        Get
            Return ResourceManager.GetString("CouldNotCheckIfAnUpdateOfParameterIsAvailableAtThisTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotConnectMailServerCheckFieldAndRetry As String
        Get
            Return ResourceManager.GetString("CouldNotConnectMailServerCheckFieldAndRetry", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key is used exactly as written. The entry it reads is separate from
    ''' CouldNotConnectToGitHub below, even though both are connection failure texts.
    ''' </summary>
    Public Shared ReadOnly Property CouldNotConnectToNorteren As String
        Get
            Return ResourceManager.GetString("CouldNotConnectToNorteren", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotConnectToGitHub As String
        Get
            Return ResourceManager.GetString("CouldNotConnectToGitHub", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotCopyTheInformationToTheClipboard As String
        Get
            Return ResourceManager.GetString("CouldNotCopyTheInformationToTheClipboard", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotDeleteFileParameter As String
        Get
            Return ResourceManager.GetString("CouldNotDeleteFileParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotDetermineTheAssemblyNameParameterBetweenParentheses As String
        Get
            Return ResourceManager.GetString("CouldNotDetermineTheAssemblyNameParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotDetermineTheInitialVersion As String
        Get
            Return ResourceManager.GetString("CouldNotDetermineTheInitialVersion", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotDownloadTheCatalogDueToAServerError As String
        Get
            Return ResourceManager.GetString("CouldNotDownloadTheCatalogDueToAServerError", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotExecuteActionCorrectlyMaxIterationCount As String
        Get
            Return ResourceManager.GetString("CouldNotExecuteActionCorrectlyMaxIterationCount", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotFindInexistentTempFile As String
        Get
            Return ResourceManager.GetString("CouldNotFindInexistentTempFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotFindTableParameterBetweenQuotesInThisWorkbook As String
        Get
            Return ResourceManager.GetString("CouldNotFindTableParameterBetweenQuotesInThisWorkbook", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This literal spells "find" with a lowercase f, unlike the neighbouring
    ''' CouldNotFindTheCatalogParameterOnTheServer. The resource entry must carry this exact
    ''' spelling, because the getter passes it unchanged. Normalizing the case in only one place
    ''' would detach the property from its text.
    ''' </summary>
    Public Shared ReadOnly Property CouldNotfindTheCatalogParameter As String
        Get
            Return ResourceManager.GetString("CouldNotfindTheCatalogParameter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key starts like the lowercase-f key above but is a separate entry. The two properties
    ''' never share a value through this code.
    ''' </summary>
    Public Shared ReadOnly Property CouldNotFindTheCatalogParameterOnTheServer As String
        Get
            Return ResourceManager.GetString("CouldNotFindTheCatalogParameterOnTheServer", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotGenerateFileParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotGenerateFileParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotGenerateSDLViewOfParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotGenerateSDLViewOfParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotGenerateTheDashboardContent As String
        Get
            Return ResourceManager.GetString("CouldNotGenerateTheDashboardContent", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotGenerateTheMap As String
        Get
            Return ResourceManager.GetString("CouldNotGenerateTheMap", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotGetProjectInformation As String
        Get
            Return ResourceManager.GetString("CouldNotGetProjectInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotGetTheAIResponse As String
        Get
            Return ResourceManager.GetString("CouldNotGetTheAIResponse", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotLoadTheMapFiles As String
        Get
            Return ResourceManager.GetString("CouldNotLoadTheMapFiles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotOpenCatalogParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotOpenCatalogParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotOpenJobColonParameter As String
        Get
            Return ResourceManager.GetString("CouldNotOpenJobColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotOpenProjectColonParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotOpenProjectColonParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotOpenTheCatalogParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotOpenTheCatalogParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key extends CouldNotOpenTheCatalogParameterBetweenQuotes and is looked up on its own.
    ''' Choosing between the two is left to the caller; neither getter falls back to the other.
    ''' </summary>
    Public Shared ReadOnly Property CouldNotOpenTheCatalogParameterBetweenQuotesOnTheServerParameter As String
        Get
            Return ResourceManager.GetString("CouldNotOpenTheCatalogParameterBetweenQuotesOnTheServerParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotOpenTheDocument As String
        Get
            Return ResourceManager.GetString("CouldNotOpenTheDocument", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotReadTheCatalogParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotReadTheCatalogParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The literal contains the spelling "Coulumn" and must be kept exactly so, since the property
    ''' name and the resource entry both use it. Correcting it in one place only would break the
    ''' match between the property and its text.
    ''' </summary>
    Public Shared ReadOnly Property CouldNotReestablishTheFilterThatThereWasInTheCoulumnParameter As String
        Get
            Return ResourceManager.GetString("CouldNotReestablishTheFilterThatThereWasInTheCoulumnParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotRelateAnyTableWithThisBusinessItem As String
        Get
            Return ResourceManager.GetString("CouldNotRelateAnyTableWithThisBusinessItem", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotReloadTheUserList As String
        Get
            Return ResourceManager.GetString("CouldNotReloadTheUserList", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotSaveFileParameterColonParameter As String
        Get
            Return ResourceManager.GetString("CouldNotSaveFileParameterColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotSaveTheLogInNorterenColonParameter As String
        Get
            Return ResourceManager.GetString("CouldNotSaveTheLogInNorterenColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotStartANewAIConversation As String
        Get
            Return ResourceManager.GetString("CouldNotStartANewAIConversation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotUpdateServerInformation As String
        Get
            Return ResourceManager.GetString("CouldNotUpdateServerInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotUpdateTheFollowingTables As String
        Get
            Return ResourceManager.GetString("CouldNotUpdateTheFollowingTables", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CouldNotUploadParameterBetweenQuotesToParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CouldNotUploadParameterBetweenQuotesToParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Count, CountFemale and CountFemaleDistinct below are three unrelated lookups. No getter
    ''' picks a variant by itself; the caller decides which property to read.
    ''' </summary>
    Public Shared ReadOnly Property Count As String
        Get
            Return ResourceManager.GetString("Count", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CountFemale As String
        Get
            Return ResourceManager.GetString("CountFemale", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CountFemaleDistinct As String
        Get
            Return ResourceManager.GetString("CountFemaleDistinct", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CountOfDifferentValues, CountOfNotNulls, CountOfNulls and CountValues each read their own
    ''' entry. Adding a similar label means adding both a property here and a matching resource key.
    ''' </summary>
    Public Shared ReadOnly Property CountOfDifferentValues As String
        Get
            Return ResourceManager.GetString("CountOfDifferentValues", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CountOfNotNulls As String
        Get
            Return ResourceManager.GetString("CountOfNotNulls", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CountOfNulls As String
        Get
            Return ResourceManager.GetString("CountOfNulls", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CountValues As String
        Get
            Return ResourceManager.GetString("CountValues", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedFileParameterBetweenAccents As String
        Get
            Return ResourceManager.GetString("CreatedFileParameterBetweenAccents", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedParameter As String
        Get
            Return ResourceManager.GetString("CreatedParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateFinalFilter As String
        Get
            Return ResourceManager.GetString("CreateFinalFilter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateForeignKey As String
        Get
            Return ResourceManager.GetString("CreateForeignKey", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is a separate entry from CreateForeignKey and CreateForeignKeys. The three differ only
    ''' by suffix, so check the exact key when editing their texts.
    ''' </summary>
    Public Shared ReadOnly Property CreateForeignKeyParameterBetweenParentheses As String
        Get
            Return ResourceManager.GetString("CreateForeignKeyParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateForeignKeys As String
        Get
            Return ResourceManager.GetString("CreateForeignKeys", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateNewCatalog As String
        Get
            Return ResourceManager.GetString("CreateNewCatalog", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateNewFemale As String
        Get
            Return ResourceManager.GetString("CreateNewFemale", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateNonUniqueIndex As String
        Get
            Return ResourceManager.GetString("CreateNonUniqueIndex", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateNugetWebZip As String
        Get
            Return ResourceManager.GetString("CreateNugetWebZip", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CreatePK and CreatePrimaryKey are two keys read independently. Changing the text of one
    ''' leaves the other as it was.
    ''' </summary>
    Public Shared ReadOnly Property CreatePK As String
        Get
            Return ResourceManager.GetString("CreatePK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreatePrimaryKey As String
        Get
            Return ResourceManager.GetString("CreatePrimaryKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateProcedureExtendedProperties As String
        Get
            Return ResourceManager.GetString("CreateProcedureExtendedProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateRequiredSchemas As String
        Get
            Return ResourceManager.GetString("CreateRequiredSchemas", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreatesANewThread As String
        Get
            Return ResourceManager.GetString("CreatesANewThread", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateSCHEMAParameterbetweenParentheses As String
        Get
            Return ResourceManager.GetString("CreateSCHEMAParameterbetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateShortcut As String
        Get
            Return ResourceManager.GetString("CreateShortcut", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateSnowflake As String
        Get
            Return ResourceManager.GetString("CreateSnowflake", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key is distinct from CreateSnowflake above. Both are fetched fresh on each read under
    ''' the current resourceCulture.
    ''' </summary>
    Public Shared ReadOnly Property CreateSnowflakeParenthesesWithAlias As String
        Get
            Return ResourceManager.GetString("CreateSnowflakeParenthesesWithAlias", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateStagingVolumeIfNotExists As String
        Get
            Return ResourceManager.GetString("CreateStagingVolumeIfNotExists", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateTable As String
        Get
            Return ResourceManager.GetString("CreateTable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateUniqueIndex As String
        Get
            Return ResourceManager.GetString("CreateUniqueIndex", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreatingMainWindow As String
        Get
            Return ResourceManager.GetString("CreatingMainWindow", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreationDate As String
        Get
            Return ResourceManager.GetString("CreationDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Credentials As String
        Get
            Return ResourceManager.GetString("Credentials", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CredentialsNotFoundParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("CredentialsNotFoundParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CredentialTypeColon As String
        Get
            Return ResourceManager.GetString("CredentialTypeColon", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Properties in this group are not in alphabetical order with their neighbours. The lookup
    ''' works only by key, so the position of a property in the class has no effect on what it
    ''' returns.
    ''' </summary>
    Public Shared ReadOnly Property SydadexCanConnectToGitHubToAccessDocumentsOrCatalogs As String
        Get
            Return ResourceManager.GetString("SydadexCanConnectToGitHubToAccessDocumentsOrCatalogs", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexConfigurationFolder As String
        Get
            Return ResourceManager.GetString("SydadexConfigurationFolder", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexEtlCannotDetermineADefaultNameForThisFile As String
        Get
            Return ResourceManager.GetString("SydadexEtlCannotDetermineADefaultNameForThisFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexEtlProject As String
        Get
            Return ResourceManager.GetString("SydadexEtlProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexManual As String
        Get
            Return ResourceManager.GetString("SydadexManual", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexServerConnectionHasBeenEstablished As String
        Get
            Return ResourceManager.GetString("SydadexServerConnectionHasBeenEstablished", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexServerParameterHasBeenInstalledSuccessfully As String
        Get
            Return ResourceManager.GetString("SydadexServerParameterHasBeenInstalledSuccessfully", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' RenreVoEditor, RenreVoExpression and RenreVoHelp use their names as keys exactly as written,
    ''' like every other property here.
    ''' </summary>
    Public Shared ReadOnly Property RenreVoEditor As String
        Get
            Return ResourceManager.GetString("RenreVoEditor", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RenreVoExpression As String
        Get
            Return ResourceManager.GetString("RenreVoExpression", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RenreVoHelp As String
        Get
            Return ResourceManager.GetString("RenreVoHelp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexUsesOpenSourceSoftwareAndThirdPartyApplications As String
        Get
            Return ResourceManager.GetString("SydadexUsesOpenSourceSoftwareAndThirdPartyApplications", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SydadexWebPage As String
        Get
            Return ResourceManager.GetString("SydadexWebPage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CssSelectorAbsentOrBadlyDefined As String
        Get
            Return ResourceManager.GetString("CssSelectorAbsentOrBadlyDefined", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CsvFiles As String
        Get
            Return ResourceManager.GetString("CsvFiles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CumulativeSum As String
        Get
            Return ResourceManager.GetString("CumulativeSum", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CumulativeSumPercentageBetweenParentheses is a separate entry from CumulativeSum. Nothing
    ''' here combines the two.
    ''' </summary>
    Public Shared ReadOnly Property CumulativeSumPercentageBetweenParentheses As String
        Get
            Return ResourceManager.GetString("CumulativeSumPercentageBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Currency As String
        Get
            Return ResourceManager.GetString("Currency", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CurrencyColon As String
        Get
            Return ResourceManager.GetString("CurrencyColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CurrentBranch As String
        Get
            Return ResourceManager.GetString("CurrentBranch", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CurrentEnvironmentParameterBetweenParentheses As String
        Get
            Return ResourceManager.GetString("CurrentEnvironmentParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CurrentLocationColon As String
        Get
            Return ResourceManager.GetString("CurrentLocationColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CurrentlyRunningAParameterBitArchitecture As String
        Get
            Return ResourceManager.GetString("CurrentlyRunningAParameterBitArchitecture", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CurrentVersionColon As String
        Get
            Return ResourceManager.GetString("CurrentVersionColon", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CurrentVersionColon and CurrentVersionColonParameter are different keys. Reading one never
    ''' returns the other's text.
    ''' </summary>
    Public Shared ReadOnly Property CurrentVersionColonParameter As String
        Get
            Return ResourceManager.GetString("CurrentVersionColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Custom As String
        Get
            Return ResourceManager.GetString("Custom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomAction As String
        Get
            Return ResourceManager.GetString("CustomAction", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomActions As String
        Get
            Return ResourceManager.GetString("CustomActions", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The long key is passed verbatim. A rename must change the property name and the literal in
    ''' the same edit.
    ''' </summary>
    Public Shared ReadOnly Property CustomActionsAllowYouToRunAJobOrAnApplicationDirectlyFromTheOptionsRibbon As String
        Get
            Return ResourceManager.GetString("CustomActionsAllowYouToRunAJobOrAnApplicationDirectlyFromTheOptionsRibbon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomMapAttributeHasNotBeenConfigured As String
        Get
            Return ResourceManager.GetString("CustomMapAttributeHasNotBeenConfigured", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomMapColon As String
        Get
            Return ResourceManager.GetString("CustomMapColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomNumericFormatStrings As String
        Get
            Return ResourceManager.GetString("CustomNumericFormatStrings", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomPopupWindow As String
        Get
            Return ResourceManager.GetString("CustomPopupWindow", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomQueryOfValuesColon As String
        Get
            Return ResourceManager.GetString("CustomQueryOfValuesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomSql As String
        Get
            Return ResourceManager.GetString("CustomSql", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CustomValue As String
        Get
            Return ResourceManager.GetString("CustomValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DailySummary As String
        Get
            Return ResourceManager.GetString("DailySummary", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DarkMode As String
        Get
            Return ResourceManager.GetString("DarkMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DashboardOpeningDiscarded As String
        Get
            Return ResourceManager.GetString("DashboardOpeningDiscarded", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Data As String
        Get
            Return ResourceManager.GetString("Data", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Database As String
        Get
            Return ResourceManager.GetString("Database", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseBackupCompletedSuccessfully As String
        Get
            Return ResourceManager.GetString("DatabaseBackupCompletedSuccessfully", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseCollation As String
        Get
            Return ResourceManager.GetString("DatabaseCollation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseColon As String
        Get
            Return ResourceManager.GetString("DatabaseColon", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key starts with "DataBase", with an uppercase B, while most nearby keys use "Database".
    ''' The casing belongs to the key, so the two spellings name different entries and must not be
    ''' unified in one place only.
    ''' </summary>
    Public Shared ReadOnly Property DataBaseConnectionNotExistsParameter As String
        Get
            Return ResourceManager.GetString("DataBaseConnectionNotExistsParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseLocationColon As String
        Get
            Return ResourceManager.GetString("DatabaseLocationColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseName As String
        Get
            Return ResourceManager.GetString("DatabaseName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseParameter As String
        Get
            Return ResourceManager.GetString("DatabaseParameter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This also uses the "DataBase" casing. Its literal matches the property name exactly, and the
    ''' resource entry must match that spelling too.
    ''' </summary>
    Public Shared ReadOnly Property DataBaseParameterBetweenQuotesHasBeenDeleted As String
        Get
            Return ResourceManager.GetString("DataBaseParameterBetweenQuotesHasBeenDeleted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseParameterCreated As String
        Get
            Return ResourceManager.GetString("DatabaseParameterCreated", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is a third key with the "DataBase" casing. Keep the literal and the resource entry
    ''' identical when editing.
    ''' </summary>
    Public Shared ReadOnly Property DataBasePatternBetweenParenthesesColon As String
        Get
            Return ResourceManager.GetString("DataBasePatternBetweenParenthesesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseProperties As String
        Get
            Return ResourceManager.GetString("DatabaseProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabaseRestorationHasBeenCompleted As String
        Get
            Return ResourceManager.GetString("DatabaseRestorationHasBeenCompleted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Databases As String
        Get
            Return ResourceManager.GetString("Databases", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatabasesColon As String
        Get
            Return ResourceManager.GetString("DatabasesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataBetweenQuotesQueryExecution As String
        Get
            Return ResourceManager.GetString("DataBetweenQuotesQueryExecution", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataInput As String
        Get
            Return ResourceManager.GetString("DataInput", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataInputColumn As String
        Get
            Return ResourceManager.GetString("DataInputColumn", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataModel As String
        Get
            Return ResourceManager.GetString("DataModel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataModelTable As String
        Get
            Return ResourceManager.GetString("DataModelTable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataProfile As String
        Get
            Return ResourceManager.GetString("DataProfile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataSourceIsNotInformed As String
        Get
            Return ResourceManager.GetString("DataSourceIsNotInformed", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataSourceNotFound As String
        Get
            Return ResourceManager.GetString("DataSourceNotFound", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The 32-bit and 64-bit data source labels are two keys that differ only in their digits. Each
    ''' property reads its own entry, and neither getter chooses between them.
    ''' </summary>
    Public Shared ReadOnly Property DataSourcesParentheses32bits As String
        Get
            Return ResourceManager.GetString("DataSourcesParentheses32bits", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataSourcesParentheses64bits As String
        Get
            Return ResourceManager.GetString("DataSourcesParentheses64bits", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DataTypeColon As String
        Get
            Return ResourceManager.GetString("DataTypeColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DateAndTime As String
        Get
            Return ResourceManager.GetString("DateAndTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatePicker As String
        Get
            Return ResourceManager.GetString("DatePicker", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Day As String
        Get
            Return ResourceManager.GetString("Day", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' DaysLowercase is a separate entry from Day. No case conversion happens in this code, so the
    ''' lowercase form must exist as its own resource text.
    ''' </summary>
    Public Shared ReadOnly Property DaysLowercase As String
        Get
            Return ResourceManager.GetString("DaysLowercase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DebugInformation As String
        Get
            Return ResourceManager.GetString("DebugInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Declarations As String
        Get
            Return ResourceManager.GetString("Declarations", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Decompressing As String
        Get
            Return ResourceManager.GetString("Decompressing", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Decrypt As String
        Get
            Return ResourceManager.GetString("Decrypt", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Dedication As String
        Get
            Return ResourceManager.GetString("Dedication", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' DefaultAggregationColon and DefaultCalculation are independent lookups, even though they
    ''' share the Default prefix.
    ''' </summary>
    Public Shared ReadOnly Property DefaultAggregationColon As String
        Get
            Return ResourceManager.GetString("DefaultAggregationColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultCalculation As String
        Get
            Return ResourceManager.GetString("DefaultCalculation", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The last property follows the same pattern: its key equals its name, and it is looked up
    ''' under resourceCulture on every read.
    ''' </summary>
    Public Shared ReadOnly Property DefaultCatalogColon As String
        Get
            Return ResourceManager.GetString("DefaultCatalogColon", resourceCulture)
        End Get
    End Property

End Class

End Namespace
