' Exposes texts from the Literals resources as shared read-only properties. Each getter asks the
' ResourceManager for the entry whose key string matches the property, passing resourceCulture, so
' the text comes in that culture's language or from the resource fallback chain. No value is
' cached: every read goes back to ResourceManager, so a change to resourceCulture shows in the
' very next read.
Namespace Language
''' <summary>
''' Keys the code reads that no Designer piece declared; their texts stand in Literals.resx.
''' </summary>
Partial Public Class Literals

    ''' <summary>
    ''' ResourceManager compares keys case-sensitively unless its IgnoreCase is set, so the string
    ''' passed to GetString must match the entry's name letter for letter.
    ''' </summary>
    Public Shared ReadOnly Property AllTablesHaveBeenGeneratedCorrectly() As String
        Get
            ' GetString returns Nothing, not an exception, when neither the culture's resources
            ' nor the neutral ones hold the key. A caller that formats or concatenates the result
            ' then works with Nothing.
            Return ResourceManager.GetString("AllTablesHaveBeenGeneratedCorrectly", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AnErrorOccurredWhileParsingColonParameter() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredWhileParsingColonParameter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The name is written twice, once as the property and once as the key string. Renaming only
    ''' the property keeps the old entry. Renaming only the string makes the property read a
    ''' different entry, or Nothing.
    ''' </summary>
    Public Shared ReadOnly Property CatalogNotFromUriExceptionMessage() As String
        Get
            Return ResourceManager.GetString("CatalogNotFromUriExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConditionIsMetActionsWillBeExecuted() As String
        Get
            Return ResourceManager.GetString("ConditionIsMetActionsWillBeExecuted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConditionNotMet() As String
        Get
            Return ResourceManager.GetString("ConditionNotMet", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ConnectionStringNotSetParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ConnectionStringNotSetParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CreateTables() As String
        Get
            Return ResourceManager.GetString("CreateTables", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CredentialsNotAvailable() As String
        Get
            Return ResourceManager.GetString("CredentialsNotAvailable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CubeGeneration() As String
        Get
            Return ResourceManager.GetString("CubeGeneration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatasetLocationNotSpecified() As String
        Get
            Return ResourceManager.GetString("DatasetLocationNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DatasetRead() As String
        Get
            Return ResourceManager.GetString("DatasetRead", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' DateColonParameter and SingleDate (further down) are separate keys. Each one needs its own
    ''' entry in every translated resx, or that language falls back on its own for that key alone.
    ''' </summary>
    Public Shared ReadOnly Property DateColonParameter() As String
        Get
            Return ResourceManager.GetString("DateColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DestinationLocationNotSet() As String
        Get
            Return ResourceManager.GetString("DestinationLocationNotSet", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorOccurredDuringCubeCreation() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredDuringCubeCreation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorParsingThisSentenceColonParameter() As String
        Get
            Return ResourceManager.GetString("ErrorParsingThisSentenceColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExecutingRowParameter() As String
        Get
            Return ResourceManager.GetString("ExecutingRowParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExecutingTheQuery() As String
        Get
            Return ResourceManager.GetString("ExecutingTheQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property IncorrectVersionFormatColonParameter() As String
        Get
            Return ResourceManager.GetString("IncorrectVersionFormatColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InvalidDownloadUrl() As String
        Get
            Return ResourceManager.GetString("InvalidDownloadUrl", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InvalidOrUnrecognizedUriFormat() As String
        Get
            Return ResourceManager.GetString("InvalidOrUnrecognizedUriFormat", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InvalidSecretKey() As String
        Get
            Return ResourceManager.GetString("InvalidSecretKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ItWasNotPossibleToValidateTheTokenItsProbablyNotValid() As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToValidateTheTokenItsProbablyNotValid", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' JsonFile and SaveJsonFile (further down) read separate entries, so translating one leaves
    ''' the other unchanged.
    ''' </summary>
    Public Shared ReadOnly Property JsonFile() As String
        Get
            Return ResourceManager.GetString("JsonFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MachineNameColonParameter() As String
        Get
            Return ResourceManager.GetString("MachineNameColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NameOfSourceDatabaseNotSpecified() As String
        Get
            Return ResourceManager.GetString("NameOfSourceDatabaseNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NoBackupFoundInIndicatedLocationParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("NoBackupFoundInIndicatedLocationParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NullActionsToExecuteExceptionMessage() As String
        Get
            Return ResourceManager.GetString("NullActionsToExecuteExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NullConditionExceptionMessage() As String
        Get
            Return ResourceManager.GetString("NullConditionExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NullForEachActionsExceptionMessage() As String
        Get
            Return ResourceManager.GetString("NullForEachActionsExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NullForEachItemsExceptionMessage() As String
        Get
            Return ResourceManager.GetString("NullForEachItemsExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ObtainDataParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ObtainDataParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ParameterCorrectlyExecuted() As String
        Get
            Return ResourceManager.GetString("ParameterCorrectlyExecuted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ParameterRowsRead() As String
        Get
            Return ResourceManager.GetString("ParameterRowsRead", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property PersonalTokenNotDefined() As String
        Get
            Return ResourceManager.GetString("PersonalTokenNotDefined", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ReadDataParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ReadDataParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' ReadTableExtendedProperties and SetTableEstendedProperties (further down) each use their key
    ''' spelled exactly as written. Changing either string needs the same change to the resx entry
    ''' name.
    ''' </summary>
    Public Shared ReadOnly Property ReadTableExtendedProperties() As String
        Get
            Return ResourceManager.GetString("ReadTableExtendedProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ReadingErrorParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ReadingErrorParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RowsHaveBeenObtainedParameter() As String
        Get
            Return ResourceManager.GetString("RowsHaveBeenObtainedParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SaveJsonFile() As String
        Get
            Return ResourceManager.GetString("SaveJsonFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SecretKeyNotSpecified() As String
        Get
            Return ResourceManager.GetString("SecretKeyNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ServerIsNotInformed() As String
        Get
            Return ResourceManager.GetString("ServerIsNotInformed", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ServiceNotFoundOnThisHost() As String
        Get
            Return ResourceManager.GetString("ServiceNotFoundOnThisHost", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key is looked up with the spelling shown here. Changing this string without renaming the
    ''' entry in every resx makes the property return Nothing.
    ''' </summary>
    Public Shared ReadOnly Property SetTableEstendedProperties() As String
        Get
            Return ResourceManager.GetString("SetTableEstendedProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Sheet() As String
        Get
            Return ResourceManager.GetString("Sheet", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SingleDate() As String
        Get
            Return ResourceManager.GetString("SingleDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SourceCatalogOfCubeNotSet() As String
        Get
            Return ResourceManager.GetString("SourceCatalogOfCubeNotSet", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SourceTableColonParameter() As String
        Get
            Return ResourceManager.GetString("SourceTableColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SqlAction() As String
        Get
            Return ResourceManager.GetString("SqlAction", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SqlFiles() As String
        Get
            Return ResourceManager.GetString("SqlFiles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SqlQuery() As String
        Get
            Return ResourceManager.GetString("SqlQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SqlSentence() As String
        Get
            Return ResourceManager.GetString("SqlSentence", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' StartAndEnd, Start and StartDate are independent entries. Code that wants one of these texts
    ''' must pick the matching property; none is built from another.
    ''' </summary>
    Public Shared ReadOnly Property StartAndEnd() As String
        Get
            Return ResourceManager.GetString("StartAndEnd", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StartReadingDataFromParameter() As String
        Get
            Return ResourceManager.GetString("StartReadingDataFromParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StartsBulkFromParameterBetweenQuotesToParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("StartsBulkFromParameterBetweenQuotesToParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StartsParallelExecutionOfNumberSignBulks() As String
        Get
            Return ResourceManager.GetString("StartsParallelExecutionOfNumberSignBulks", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StatementGeneratedOnTheServer() As String
        Get
            Return ResourceManager.GetString("StatementGeneratedOnTheServer", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StorageNotFoundParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("StorageNotFoundParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Subquery() As String
        Get
            Return ResourceManager.GetString("Subquery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SubqueryBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("SubqueryBetweenParentheses", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key, like every other one, is matched exactly as written. Renaming the property is safe
    ''' as long as the string stays the same as the resx entry.
    ''' </summary>
    Public Shared ReadOnly Property Substraction() As String
        Get
            Return ResourceManager.GetString("Substraction", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Summary and SummaryColon are two entries, so any punctuation difference between them lives
    ''' in the resx texts, not in code.
    ''' </summary>
    Public Shared ReadOnly Property Summary() As String
        Get
            Return ResourceManager.GetString("Summary", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SupportsNullsColonParameter() As String
        Get
            Return ResourceManager.GetString("SupportsNullsColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TableDoesNotHaveColumnParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TableDoesNotHaveColumnParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TableNotFound() As String
        Get
            Return ResourceManager.GetString("TableNotFound", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TableStructureIsUnknown() As String
        Get
            Return ResourceManager.GetString("TableStructureIsUnknown", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TablesToLoadNotSpecified() As String
        Get
            Return ResourceManager.GetString("TablesToLoadNotSpecified", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' TargetSchemaColon and TargetSchemaNotSpecified are separate keys, looked up with the same
    ''' resourceCulture as every other property here.
    ''' </summary>
    Public Shared ReadOnly Property TargetSchemaColon() As String
        Get
            Return ResourceManager.GetString("TargetSchemaColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TargetSchemaNotSpecified() As String
        Get
            Return ResourceManager.GetString("TargetSchemaNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TestsResults() As String
        Get
            Return ResourceManager.GetString("TestsResults", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TestsSmtpAccountWrongCredentialsMessage() As String
        Get
            Return ResourceManager.GetString("TestsSmtpAccountWrongCredentialsMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TextFile() As String
        Get
            Return ResourceManager.GetString("TextFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TextOutsideASectionColonParameter() As String
        Get
            Return ResourceManager.GetString("TextOutsideASectionColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheBackUpHasBeenCreatedColonParameter() As String
        Get
            Return ResourceManager.GetString("TheBackUpHasBeenCreatedColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheBackupHasBeenCompressedColonParameter() As String
        Get
            Return ResourceManager.GetString("TheBackupHasBeenCompressedColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheBusinessItemParameterBetweenQuotesIsNotDocumented() As String
        Get
            Return ResourceManager.GetString("TheBusinessItemParameterBetweenQuotesIsNotDocumented", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCatalogParameterBetweenParenthesesIsBadDefined() As String
        Get
            Return ResourceManager.GetString("TheCatalogParameterBetweenParenthesesIsBadDefined", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCatalogToUseHasNotBeenSpecified() As String
        Get
            Return ResourceManager.GetString("TheCatalogToUseHasNotBeenSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCmdActionsCanOnlyBeExecutedFromTheCronoConsole() As String
        Get
            Return ResourceManager.GetString("TheCmdActionsCanOnlyBeExecutedFromTheCronoConsole", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCodeDoesNotHaveTheExpectedFormat() As String
        Get
            Return ResourceManager.GetString("TheCodeDoesNotHaveTheExpectedFormat", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCubeHasBeenGeneratedCorrectly() As String
        Get
            Return ResourceManager.GetString("TheCubeHasBeenGeneratedCorrectly", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheDestinationFileOutputMustBeDefined() As String
        Get
            Return ResourceManager.GetString("TheDestinationFileOutputMustBeDefined", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheTableIsNotConfiguredToBeLoadedViaBulk() As String
        Get
            Return ResourceManager.GetString("TheTableIsNotConfiguredToBeLoadedViaBulk", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheValueEnteredIsNotAValidNorterenAddress() As String
        Get
            Return ResourceManager.GetString("TheValueEnteredIsNotAValidNorterenAddress", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property UnknownActionExists() As String
        Get
            Return ResourceManager.GetString("UnknownActionExists", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property UserColonParameter() As String
        Get
            Return ResourceManager.GetString("UserColonParameter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The order of properties has no effect on lookup. A new key can be placed anywhere in the
    ''' class, and a key's position says nothing about its resx entry.
    ''' </summary>
    Public Shared ReadOnly Property NullDataVariablesExceptionMessage() As String
        Get
            Return ResourceManager.GetString("NullDataVariablesExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property QueryResultEmptyMustBeSingleRowExceptionMessage() As String
        Get
            Return ResourceManager.GetString("QueryResultEmptyMustBeSingleRowExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property QueryResultMoreThanOneRowMustBeSingleRowExceptionMessage() As String
        Get
            Return ResourceManager.GetString("QueryResultMoreThanOneRowMustBeSingleRowExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property XmlFileNotSpecified() As String
        Get
            Return ResourceManager.GetString("XmlFileNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SummaryColon() As String
        Get
            Return ResourceManager.GetString("SummaryColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TestConnectionUnassignedDataSourceMessage() As String
        Get
            Return ResourceManager.GetString("TestConnectionUnassignedDataSourceMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CronoServerConnectionHasBeenEstablished() As String
        Get
            Return ResourceManager.GetString("CronoServerConnectionHasBeenEstablished", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheApplicationDoesNotDeclareItsReleaseNameColonItIsNotACliApplication() As String
        Get
            Return ResourceManager.GetString("TheApplicationDoesNotDeclareItsReleaseNameColonItIsNotACliApplication", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Like every property here, this getter only returns the text. Any rule the name describes is
    ''' enforced, if at all, by whatever code reads it.
    ''' </summary>
    Public Shared ReadOnly Property StockChartsNeedOneDimensionAndThreeOrFourIndicators() As String
        Get
            Return ResourceManager.GetString("StockChartsNeedOneDimensionAndThreeOrFourIndicators", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheAttributeToLinkParameterWithTheMapHasNotBeenSpecifiedInTheCatalog() As String
        Get
            Return ResourceManager.GetString("TheAttributeToLinkParameterWithTheMapHasNotBeenSpecifiedInTheCatalog", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCalendarNeedsADateDimension() As String
        Get
            Return ResourceManager.GetString("TheCalendarNeedsADateDimension", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCalendarRequiresAnyDataToShowInAdditionToTheDate() As String
        Get
            Return ResourceManager.GetString("TheCalendarRequiresAnyDataToShowInAdditionToTheDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property That() As String
        Get
            Return ResourceManager.GetString("That", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ThatNot() As String
        Get
            Return ResourceManager.GetString("ThatNot", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' As a Shared property of Literals, StartsWith is reached as Literals.StartsWith and does not
    ''' clash with String.StartsWith on string values.
    ''' </summary>
    Public Shared ReadOnly Property StartsWith() As String
        Get
            Return ResourceManager.GetString("StartsWith", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BadRouteDefinitionColonParameter() As String
        Get
            Return ResourceManager.GetString("BadRouteDefinitionColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BadSegmentDefinitionColonParameter() As String
        Get
            Return ResourceManager.GetString("BadSegmentDefinitionColonParameter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' A property name may appear only once across all declarations of the partial class Literals.
    ''' A key that already has a property cannot get a second one of the same name.
    ''' </summary>
    Public Shared ReadOnly Property AccessKey() As String
        Get
            Return ResourceManager.GetString("AccessKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSite() As String
        Get
            Return ResourceManager.GetString("ActiveSite", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Advanced() As String
        Get
            Return ResourceManager.GetString("Advanced", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskEnsureWantUpdateSydadexServerToVersionParameter() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantUpdateSydadexServerToVersionParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutenticationMode() As String
        Get
            Return ResourceManager.GetString("AutenticationMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutomaticDiskOrServerLocation() As String
        Get
            Return ResourceManager.GetString("AutomaticDiskOrServerLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BbddTarget() As String
        Get
            Return ResourceManager.GetString("BbddTarget", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' CatalogsLocation and LocationOfCatalogs (further down) are different keys that each need
    ''' their own entry; neither falls back to the other.
    ''' </summary>
    Public Shared ReadOnly Property CatalogsLocation() As String
        Get
            Return ResourceManager.GetString("CatalogsLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Change() As String
        Get
            Return ResourceManager.GetString("Change", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClientSecret() As String
        Get
            Return ResourceManager.GetString("ClientSecret", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoCheck() As String
        Get
            Return ResourceManager.GetString("DoCheck", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentInformation() As String
        Get
            Return ResourceManager.GetString("DocumentInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditEndpoint() As String
        Get
            Return ResourceManager.GetString("EditEndpoint", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditProperties() As String
        Get
            Return ResourceManager.GetString("EditProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Expression() As String
        Get
            Return ResourceManager.GetString("Expression", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' GlobalSqlHistory and SqlHistory (further down) are unrelated lookups as far as this code
    ''' goes; each reads only its own entry.
    ''' </summary>
    Public Shared ReadOnly Property GlobalSqlHistory() As String
        Get
            Return ResourceManager.GetString("GlobalSqlHistory", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Home() As String
        Get
            Return ResourceManager.GetString("Home", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Host() As String
        Get
            Return ResourceManager.GetString("Host", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Indexes() As String
        Get
            Return ResourceManager.GetString("Indexes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property InstallationVerification() As String
        Get
            Return ResourceManager.GetString("InstallationVerification", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property JsonApiService() As String
        Get
            Return ResourceManager.GetString("JsonApiService", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property LocationOfCatalogs() As String
        Get
            Return ResourceManager.GetString("LocationOfCatalogs", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' NamedDirectories and NamedDirectory are two keys, so the plural and singular texts are
    ''' translated separately in each resx.
    ''' </summary>
    Public Shared ReadOnly Property NamedDirectories() As String
        Get
            Return ResourceManager.GetString("NamedDirectories", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NamedDirectory() As String
        Get
            Return ResourceManager.GetString("NamedDirectory", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NewDedication() As String
        Get
            Return ResourceManager.GetString("NewDedication", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NewVariable() As String
        Get
            Return ResourceManager.GetString("NewVariable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Password() As String
        Get
            Return ResourceManager.GetString("Password", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ProfileName() As String
        Get
            Return ResourceManager.GetString("ProfileName", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Region here is only a property name. The key string "Region" is what must match the resx
    ''' entry.
    ''' </summary>
    Public Shared ReadOnly Property Region() As String
        Get
            Return ResourceManager.GetString("Region", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RenreVo() As String
        Get
            Return ResourceManager.GetString("RenreVo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ReportsFromCubesAreNotYetAvailable() As String
        Get
            Return ResourceManager.GetString("ReportsFromCubesAreNotYetAvailable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonGroupRequestOptions() As String
        Get
            Return ResourceManager.GetString("RibbonGroupRequestOptions", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' SecretKey shares no lookup with SecretKeyNotSpecified or InvalidSecretKey; each of the three
    ''' reads its own entry.
    ''' </summary>
    Public Shared ReadOnly Property SecretKey() As String
        Get
            Return ResourceManager.GetString("SecretKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectDiskLocation() As String
        Get
            Return ResourceManager.GetString("SelectDiskLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectDocumentsServerLocation() As String
        Get
            Return ResourceManager.GetString("SelectDocumentsServerLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ShowValues() As String
        Get
            Return ResourceManager.GetString("ShowValues", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SiteProperties() As String
        Get
            Return ResourceManager.GetString("SiteProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SqlHistory() As String
        Get
            Return ResourceManager.GetString("SqlHistory", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Start() As String
        Get
            Return ResourceManager.GetString("Start", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StartDate() As String
        Get
            Return ResourceManager.GetString("StartDate", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' StartDate and StartDateColon are separate entries, so a culture that lacks one of them falls
    ''' back for that key while still using its own text for the other.
    ''' </summary>
    Public Shared ReadOnly Property StartDateColon() As String
        Get
            Return ResourceManager.GetString("StartDateColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Status() As String
        Get
            Return ResourceManager.GetString("Status", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Under the default case-sensitive lookup, this key finds only an entry whose name has the
    ''' same capital H as the string here.
    ''' </summary>
    Public Shared ReadOnly Property THeCarlsDirectoryLocationMustPointToTheDirectoryInWhichTheCatalogs() As String
        Get
            Return ResourceManager.GetString("THeCarlsDirectoryLocationMustPointToTheDirectoryInWhichTheCatalogs", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TableValues() As String
        Get
            Return ResourceManager.GetString("TableValues", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Tables() As String
        Get
            Return ResourceManager.GetString("Tables", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheDedicationMustBeWritten() As String
        Get
            Return ResourceManager.GetString("TheDedicationMustBeWritten", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheFileMustBeInsideParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TheFileMustBeInsideParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property UpdatingElipsis() As String
        Get
            Return ResourceManager.GetString("UpdatingElipsis", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property UserInformation() As String
        Get
            Return ResourceManager.GetString("UserInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property UserMail() As String
        Get
            Return ResourceManager.GetString("UserMail", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property UserRole() As String
        Get
            Return ResourceManager.GetString("UserRole", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The value changes with resourceCulture at each read, so callers that keep the returned
    ''' string hold the text of the culture in force when they read it.
    ''' </summary>
    Public Shared ReadOnly Property Variables() As String
        Get
            Return ResourceManager.GetString("Variables", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Public is a reserved word in Visual Basic, so the property takes a leading underscore. The
    ''' key string carries the same underscore, so the resx entry must be named _Public, not Public.
    ''' </summary>
    Public Shared ReadOnly Property _Public() As String
        Get
            Return ResourceManager.GetString("_Public", resourceCulture)
        End Get
    End Property

End Class
End Namespace
