Option Strict Off
Option Explicit On

Namespace Language
Partial Public Class Literals

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Public Shared ReadOnly Property AskWantToCheckThisJoinLastVerificationDataColonParameterLastVerificationTimeColonParameterSeconds() As String
        Get
            Return ResourceManager.GetString("AskWantToCheckThisJoinLastVerificationDataColonParameterLastVerificationTimeColonParameterS" &
                                            "econds", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantToDeleteTheFolderParameterBetweenQuotesAndAllItsContents() As String
        Get
            Return ResourceManager.GetString("AskWantToDeleteTheFolderParameterBetweenQuotesAndAllItsContents", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantToEnterCredentialsAtThisTime() As String
        Get
            Return ResourceManager.GetString("AskWantToEnterCredentialsAtThisTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantToExecuteTheFollowingCommand() As String
        Get
            Return ResourceManager.GetString("AskWantToExecuteTheFollowingCommand", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantToMoveTheDocumentToParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantToMoveTheDocumentToParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantToSelectANewPath() As String
        Get
            Return ResourceManager.GetString("AskWantToSelectANewPath", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantToUpdateThem() As String
        Get
            Return ResourceManager.GetString("AskWantToUpdateThem", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AskWantUploadTheChangesToTheSource() As String
        Get
            Return ResourceManager.GetString("AskWantUploadTheChangesToTheSource", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Assistant() As String
        Get
            Return ResourceManager.GetString("Assistant", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Assistants() As String
        Get
            Return ResourceManager.GetString("Assistants", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ATemporaryCopyOfTheModifiedFilesHasBeenSavedCanRecoverFilesNextTimeOpenThisProject() As String
        Get
            Return ResourceManager.GetString("ATemporaryCopyOfTheModifiedFilesHasBeenSavedCanRecoverFilesNextTimeOpenThisProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AtLeastParameterParameterMustBeSelected() As String
        Get
            Return ResourceManager.GetString("AtLeastParameterParameterMustBeSelected", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AttachmentNotIncluded() As String
        Get
            Return ResourceManager.GetString("AttachmentNotIncluded", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AttachmentsNotIncluded() As String
        Get
            Return ResourceManager.GetString("AttachmentsNotIncluded", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AtTheBeginning() As String
        Get
            Return ResourceManager.GetString("AtTheBeginning", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AtTheEnd() As String
        Get
            Return ResourceManager.GetString("AtTheEnd", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AuthenticationDateColon() As String
        Get
            Return ResourceManager.GetString("AuthenticationDateColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AuthenticationModeColon() As String
        Get
            Return ResourceManager.GetString("AuthenticationModeColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AuthenticationOAuth20ParenthesesAuthorizationCodeFlowWithPkce() As String
        Get
            Return ResourceManager.GetString("AuthenticationOAuth20ParenthesesAuthorizationCodeFlowWithPkce", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Author() As String
        Get
            Return ResourceManager.GetString("Author", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AuthorColon() As String
        Get
            Return ResourceManager.GetString("AuthorColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Authorization() As String
        Get
            Return ResourceManager.GetString("Authorization", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AuthorizationRulesColon() As String
        Get
            Return ResourceManager.GetString("AuthorizationRulesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Authorizations() As String
        Get
            Return ResourceManager.GetString("Authorizations", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutomateSubmissions() As String
        Get
            Return ResourceManager.GetString("AutomateSubmissions", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Automatic() As String
        Get
            Return ResourceManager.GetString("Automatic", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutomaticDetection() As String
        Get
            Return ResourceManager.GetString("AutomaticDetection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutomaticUpdatesAreDisabled() As String
        Get
            Return ResourceManager.GetString("AutomaticUpdatesAreDisabled", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AutoRename() As String
        Get
            Return ResourceManager.GetString("AutoRename", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AvailableColumnsColon() As String
        Get
            Return ResourceManager.GetString("AvailableColumnsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AvailableLanguagesColon() As String
        Get
            Return ResourceManager.GetString("AvailableLanguagesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AVariableWithThisNameAlreadyExists() As String
        Get
            Return ResourceManager.GetString("AVariableWithThisNameAlreadyExists", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Average() As String
        Get
            Return ResourceManager.GetString("Average", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AverageDuration() As String
        Get
            Return ResourceManager.GetString("AverageDuration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AvoidIncludingTheSameTableSeveralTimesInTheSameDiagramColon() As String
        Get
            Return ResourceManager.GetString("AvoidIncludingTheSameTableSeveralTimesInTheSameDiagramColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Awaiting() As String
        Get
            Return ResourceManager.GetString("Awaiting", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property AwaitingElipsis() As String
        Get
            Return ResourceManager.GetString("AwaitingElipsis", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Back() As String
        Get
            Return ResourceManager.GetString("Back", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BackgroundColorColon() As String
        Get
            Return ResourceManager.GetString("BackgroundColorColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BackupsFolder() As String
        Get
            Return ResourceManager.GetString("BackupsFolder", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BackupStartsAtColon() As String
        Get
            Return ResourceManager.GetString("BackupStartsAtColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BadExtensionDefinitionExceptionMessage() As String
        Get
            Return ResourceManager.GetString("BadExtensionDefinitionExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BakDirectoryNotSpecified() As String
        Get
            Return ResourceManager.GetString("BakDirectoryNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bar() As String
        Get
            Return ResourceManager.GetString("Bar", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bars() As String
        Get
            Return ResourceManager.GetString("Bars", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BaseDirectoryNotSpecified() As String
        Get
            Return ResourceManager.GetString("BaseDirectoryNotSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BasicDataOfTheAuthenticatedUser() As String
        Get
            Return ResourceManager.GetString("BasicDataOfTheAuthenticatedUser", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Basics() As String
        Get
            Return ResourceManager.GetString("Basics", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Basque() As String
        Get
            Return ResourceManager.GetString("Basque", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BatchFiles() As String
        Get
            Return ResourceManager.GetString("BatchFiles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Below() As String
        Get
            Return ResourceManager.GetString("Below", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Between() As String
        Get
            Return ResourceManager.GetString("Between", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BetweenAllCronoApplicationsAndUsersOfThisMachine() As String
        Get
            Return ResourceManager.GetString("BetweenAllCronoApplicationsAndUsersOfThisMachine", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BetweenAllCronoApplicationsOfThisUser() As String
        Get
            Return ResourceManager.GetString("BetweenAllCronoApplicationsOfThisUser", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Binding() As String
        Get
            Return ResourceManager.GetString("Binding", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BindingErrorsColon() As String
        Get
            Return ResourceManager.GetString("BindingErrorsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bindings() As String
        Get
            Return ResourceManager.GetString("Bindings", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BindingsColon() As String
        Get
            Return ResourceManager.GetString("BindingsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BlankProject() As String
        Get
            Return ResourceManager.GetString("BlankProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BlobAlreadyUploaded() As String
        Get
            Return ResourceManager.GetString("BlobAlreadyUploaded", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BmpImage() As String
        Get
            Return ResourceManager.GetString("BmpImage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BothUrisMustHaveTheSameSchemeAndHost() As String
        Get
            Return ResourceManager.GetString("BothUrisMustHaveTheSameSchemeAndHost", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bottom() As String
        Get
            Return ResourceManager.GetString("Bottom", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BottomColon() As String
        Get
            Return ResourceManager.GetString("BottomColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BottomLeft() As String
        Get
            Return ResourceManager.GetString("BottomLeft", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BottomRight() As String
        Get
            Return ResourceManager.GetString("BottomRight", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BranchList() As String
        Get
            Return ResourceManager.GetString("BranchList", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BranchName() As String
        Get
            Return ResourceManager.GetString("BranchName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BranchNotFoundColonParameter() As String
        Get
            Return ResourceManager.GetString("BranchNotFoundColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Browse() As String
        Get
            Return ResourceManager.GetString("Browse", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bubbles() As String
        Get
            Return ResourceManager.GetString("Bubbles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BucketNameColon() As String
        Get
            Return ResourceManager.GetString("BucketNameColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bundle() As String
        Get
            Return ResourceManager.GetString("Bundle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Bundled() As String
        Get
            Return ResourceManager.GetString("Bundled", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessActionsColon() As String
        Get
            Return ResourceManager.GetString("BusinessActionsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItem() As String
        Get
            Return ResourceManager.GetString("BusinessItem", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItemColon() As String
        Get
            Return ResourceManager.GetString("BusinessItemColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItemDefinitionTooLongMessage() As String
        Get
            Return ResourceManager.GetString("BusinessItemDefinitionTooLongMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItemEmptyDefinitionMessage() As String
        Get
            Return ResourceManager.GetString("BusinessItemEmptyDefinitionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItemEmptyNameMessage() As String
        Get
            Return ResourceManager.GetString("BusinessItemEmptyNameMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItems() As String
        Get
            Return ResourceManager.GetString("BusinessItems", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItemsColon() As String
        Get
            Return ResourceManager.GetString("BusinessItemsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BusinessItemsTranslatedFromParameterToParameter() As String
        Get
            Return ResourceManager.GetString("BusinessItemsTranslatedFromParameterToParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cache() As String
        Get
            Return ResourceManager.GetString("Cache", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CacheLocation() As String
        Get
            Return ResourceManager.GetString("CacheLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CacheUpdated() As String
        Get
            Return ResourceManager.GetString("CacheUpdated", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CalculatedParameter() As String
        Get
            Return ResourceManager.GetString("CalculatedParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CalculateWhereClauseAutomatically() As String
        Get
            Return ResourceManager.GetString("CalculateWhereClauseAutomatically", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CalculatingDataTypeOfTheBusinessItemsThisActionOnlyNecessaryOncePerCatalog() As String
        Get
            Return ResourceManager.GetString("CalculatingDataTypeOfTheBusinessItemsThisActionOnlyNecessaryOncePerCatalog", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Calculator() As String
        Get
            Return ResourceManager.GetString("Calculator", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Calendar() As String
        Get
            Return ResourceManager.GetString("Calendar", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NorterenActivated() As String
        Get
            Return ResourceManager.GetString("NorterenActivated", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NorterenIdAndNorterenTokenMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("NorterenIdAndNorterenTokenMustBeSpecified", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property NorterenIsCronoProjectManagerItAllowsIncidentManagementFacilitatesTheMonitoringOfLoadsAndServesAsRepositoryForDocumentsAndCatalogs() As String
        Get
            Return ResourceManager.GetString("NorterenIsCronoProjectManagerItAllowsIncidentManagementFacilitatesTheMonitoringOfLoadsAndSe" &
                                            "rvesAsRepositoryForDocumentsAndCatalogs", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cancel() As String
        Get
            Return ResourceManager.GetString("Cancel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cancelling() As String
        Get
            Return ResourceManager.GetString("Cancelling", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Candle() As String
        Get
            Return ResourceManager.GetString("Candle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotBeQueriesWithSameName() As String
        Get
            Return ResourceManager.GetString("CannotBeQueriesWithSameName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotBeRepresentedMapsWithMoreThanTwoThousandRecords() As String
        Get
            Return ResourceManager.GetString("CannotBeRepresentedMapsWithMoreThanTwoThousandRecords", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotChangeItemTypeWhenFoldersAndBusinessITemsHaveBeenSelectedAtTheSameTime() As String
        Get
            Return ResourceManager.GetString("CannotChangeItemTypeWhenFoldersAndBusinessITemsHaveBeenSelectedAtTheSameTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotConnectToTheServerColon() As String
        Get
            Return ResourceManager.GetString("CannotConnectToTheServerColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotCreateASingleObjectBecauseTheQueryReturnsMultipleRows() As String
        Get
            Return ResourceManager.GetString("CannotCreateASingleObjectBecauseTheQueryReturnsMultipleRows", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotCreateNewProjectInSelectedPathBecauseAlreadyContainsProjectOrItIsInsideAnotherProject() As String
        Get
            Return ResourceManager.GetString("CannotCreateNewProjectInSelectedPathBecauseAlreadyContainsProjectOrItIsInsideAnotherProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotCreateThisJoinsBecausePathFromParameterToPArameterAlreadyExistsAndCircularJoinWouldBeCreated() As String
        Get
            Return ResourceManager.GetString("CannotCreateThisJoinsBecausePathFromParameterToPArameterAlreadyExistsAndCircularJoinWouldBeCr" &
                                            "eated", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotDeleteParameterBecauseItShouldBeAtLeastOneReportOnTheDocument() As String
        Get
            Return ResourceManager.GetString("CannotDeleteParameterBecauseItShouldBeAtLeastOneReportOnTheDocument", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotDisplayTheResultBecauseSomeRecordWasFoundWithoutADate() As String
        Get
            Return ResourceManager.GetString("CannotDisplayTheResultBecauseSomeRecordWasFoundWithoutADate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotEditTheCurrentTableBecauseItWasNotGeneratedWithQuanoRex() As String
        Get
            Return ResourceManager.GetString("CannotEditTheCurrentTableBecauseItWasNotGeneratedWithQuanoRex", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotFindTheReferencedBusinessItemParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("CannotFindTheReferencedBusinessItemParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotLoadTheDbfMapFile() As String
        Get
            Return ResourceManager.GetString("CannotLoadTheDbfMapFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotLoadTheShpMapFile() As String
        Get
            Return ResourceManager.GetString("CannotLoadTheShpMapFile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotLocateMapFileParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("CannotLocateMapFileParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotRenameFileBecauseAnotherFileNamedParameterBetweenQuotesAlreadyExists() As String
        Get
            Return ResourceManager.GetString("CannotRenameFileBecauseAnotherFileNamedParameterBetweenQuotesAlreadyExists", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotRepresentAnyKindOfChartWithMoreThanTenThousandRecords() As String
        Get
            Return ResourceManager.GetString("CannotRepresentAnyKindOfChartWithMoreThanTenThousandRecords", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotRepresentBarOrPieChartsWithMoreThanThousandRecords() As String
        Get
            Return ResourceManager.GetString("CannotRepresentBarOrPieChartsWithMoreThanThousandRecords", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotSaveIntoFolderParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("CannotSaveIntoFolderParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotSelectTheSameBusinessItemToDelete() As String
        Get
            Return ResourceManager.GetString("CannotSelectTheSameBusinessItemToDelete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CannotUploadTheFileBecauseItDoesNotExists() As String
        Get
            Return ResourceManager.GetString("CannotUploadTheFileBecauseItDoesNotExists", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Car() As String
        Get
            Return ResourceManager.GetString("Car", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Cards() As String
        Get
            Return ResourceManager.GetString("Cards", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CarefulIfTheseNamesDoNotMatchThoseOfTheDatabaseEverythingThatUsesTheseTablesWillFailAlsoAnyChangeInTheLogTableForcesRedeployingAllTheProceduresOfTheProject() As String
        Get
            Return ResourceManager.GetString("CarefulIfTheseNamesDoNotMatchThoseOfTheDatabaseEverythingThatUsesTheseTablesWillFailAlsoAnyC" &
                                            "hangeInTheLogTableForcesRedeployingAllTheProceduresOfTheProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Catalan() As String
        Get
            Return ResourceManager.GetString("Catalan", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Catalog() As String
        Get
            Return ResourceManager.GetString("Catalog", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogColon() As String
        Get
            Return ResourceManager.GetString("CatalogColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogLocation() As String
        Get
            Return ResourceManager.GetString("CatalogLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogNotFoundParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("CatalogNotFoundParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogParameter() As String
        Get
            Return ResourceManager.GetString("CatalogParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogProperties() As String
        Get
            Return ResourceManager.GetString("CatalogProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Catalogs() As String
        Get
            Return ResourceManager.GetString("Catalogs", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogsAuthorizations() As String
        Get
            Return ResourceManager.GetString("CatalogsAuthorizations", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogsColon() As String
        Get
            Return ResourceManager.GetString("CatalogsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CatalogsLocationColon() As String
        Get
            Return ResourceManager.GetString("CatalogsLocationColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Category() As String
        Get
            Return ResourceManager.GetString("Category", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Centered() As String
        Get
            Return ResourceManager.GetString("Centered", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangeCatalog() As String
        Get
            Return ResourceManager.GetString("ChangeCatalog", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangeItemType() As String
        Get
            Return ResourceManager.GetString("ChangeItemType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChangeName() As String
        Get
            Return ResourceManager.GetString("ChangeName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Chart() As String
        Get
            Return ResourceManager.GetString("Chart", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChartColorPaletteColon() As String
        Get
            Return ResourceManager.GetString("ChartColorPaletteColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChartLast30Loads() As String
        Get
            Return ResourceManager.GetString("ChartLast30Loads", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChartSettings() As String
        Get
            Return ResourceManager.GetString("ChartSettings", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChartStackColon() As String
        Get
            Return ResourceManager.GetString("ChartStackColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ChartType() As String
        Get
            Return ResourceManager.GetString("ChartType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Check() As String
        Get
            Return ResourceManager.GetString("Check", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckAccessForColon() As String
        Get
            Return ResourceManager.GetString("CheckAccessForColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckAll() As String
        Get
            Return ResourceManager.GetString("CheckAll", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckAllTablesStructures() As String
        Get
            Return ResourceManager.GetString("CheckAllTablesStructures", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckBoxesOfButtonsYouWantToUseInProject() As String
        Get
            Return ResourceManager.GetString("CheckBoxesOfButtonsYouWantToUseInProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckConnection() As String
        Get
            Return ResourceManager.GetString("CheckConnection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckCurrent() As String
        Get
            Return ResourceManager.GetString("CheckCurrent", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckFields() As String
        Get
            Return ResourceManager.GetString("CheckFields", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckingConnectionElipsis() As String
        Get
            Return ResourceManager.GetString("CheckingConnectionElipsis", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckingForUpdatesElipsis() As String
        Get
            Return ResourceManager.GetString("CheckingForUpdatesElipsis", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckingTableStructureParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("CheckingTableStructureParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckItems() As String
        Get
            Return ResourceManager.GetString("CheckItems", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckJoin() As String
        Get
            Return ResourceManager.GetString("CheckJoin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckJoins() As String
        Get
            Return ResourceManager.GetString("CheckJoins", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckNow() As String
        Get
            Return ResourceManager.GetString("CheckNow", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckStatus() As String
        Get
            Return ResourceManager.GetString("CheckStatus", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckTheCronoWikiToDiscoverAllTheFeatures() As String
        Get
            Return ResourceManager.GetString("CheckTheCronoWikiToDiscoverAllTheFeatures", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckTheDatabaseStructure() As String
        Get
            Return ResourceManager.GetString("CheckTheDatabaseStructure", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckTheInternetConnectionAndThatTheServerIsWorkingProperly() As String
        Get
            Return ResourceManager.GetString("CheckTheInternetConnectionAndThatTheServerIsWorkingProperly", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CheckUniqueness() As String
        Get
            Return ResourceManager.GetString("CheckUniqueness", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Circular() As String
        Get
            Return ResourceManager.GetString("Circular", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Classic() As String
        Get
            Return ResourceManager.GetString("Classic", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CleanWhite() As String
        Get
            Return ResourceManager.GetString("CleanWhite", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Clear() As String
        Get
            Return ResourceManager.GetString("Clear", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClearColumns() As String
        Get
            Return ResourceManager.GetString("ClearColumns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClearFilters() As String
        Get
            Return ResourceManager.GetString("ClearFilters", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClearQuery() As String
        Get
            Return ResourceManager.GetString("ClearQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClearSelection() As String
        Get
            Return ResourceManager.GetString("ClearSelection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClearValue() As String
        Get
            Return ResourceManager.GetString("ClearValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClientId() As String
        Get
            Return ResourceManager.GetString("ClientId", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClientSecretColon() As String
        Get
            Return ResourceManager.GetString("ClientSecretColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Close() As String
        Get
            Return ResourceManager.GetString("Close", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseAll() As String
        Get
            Return ResourceManager.GetString("CloseAll", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseAllButThis() As String
        Get
            Return ResourceManager.GetString("CloseAllButThis", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseAllFolders() As String
        Get
            Return ResourceManager.GetString("CloseAllFolders", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseAllSaved() As String
        Get
            Return ResourceManager.GetString("CloseAllSaved", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseAllTemporals() As String
        Get
            Return ResourceManager.GetString("CloseAllTemporals", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseDate() As String
        Get
            Return ResourceManager.GetString("CloseDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ClosedFemalePlural() As String
        Get
            Return ResourceManager.GetString("ClosedFemalePlural", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseOtherFolders() As String
        Get
            Return ResourceManager.GetString("CloseOtherFolders", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CloseWindowWhenExecutionFinished() As String
        Get
            Return ResourceManager.GetString("CloseWindowWhenExecutionFinished", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Code() As String
        Get
            Return ResourceManager.GetString("Code", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CodeColon() As String
        Get
            Return ResourceManager.GetString("CodeColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Collapse() As String
        Get
            Return ResourceManager.GetString("Collapse", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CollapseAll() As String
        Get
            Return ResourceManager.GetString("CollapseAll", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CollapseChildren() As String
        Get
            Return ResourceManager.GetString("CollapseChildren", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CollectionAlreadyBeingUpdatedExceptionMessage() As String
        Get
            Return ResourceManager.GetString("CollectionAlreadyBeingUpdatedExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColorPalette() As String
        Get
            Return ResourceManager.GetString("ColorPalette", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Colors() As String
        Get
            Return ResourceManager.GetString("Colors", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Column() As String
        Get
            Return ResourceManager.GetString("Column", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnChooser() As String
        Get
            Return ResourceManager.GetString("ColumnChooser", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnColonParameter() As String
        Get
            Return ResourceManager.GetString("ColumnColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnCountColonParameter() As String
        Get
            Return ResourceManager.GetString("ColumnCountColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnFilter() As String
        Get
            Return ResourceManager.GetString("ColumnFilter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnFilterColon() As String
        Get
            Return ResourceManager.GetString("ColumnFilterColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnFilterEllipsis() As String
        Get
            Return ResourceManager.GetString("ColumnFilterEllipsis", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnFilterType() As String
        Get
            Return ResourceManager.GetString("ColumnFilterType", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnName() As String
        Get
            Return ResourceManager.GetString("ColumnName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnProperties() As String
        Get
            Return ResourceManager.GetString("ColumnProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Columns() As String
        Get
            Return ResourceManager.GetString("Columns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnsColon() As String
        Get
            Return ResourceManager.GetString("ColumnsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnsExtendedProperties() As String
        Get
            Return ResourceManager.GetString("ColumnsExtendedProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ColumnSubtotalLocation() As String
        Get
            Return ResourceManager.GetString("ColumnSubtotalLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Comments() As String
        Get
            Return ResourceManager.GetString("Comments", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CommonProperties() As String
        Get
            Return ResourceManager.GetString("CommonProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CompatibleFiles() As String
        Get
            Return ResourceManager.GetString("CompatibleFiles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CompleteWeek() As String
        Get
            Return ResourceManager.GetString("CompleteWeek", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CompressingParameter() As String
        Get
            Return ResourceManager.GetString("CompressingParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ComputerConnection() As String
        Get
            Return ResourceManager.GetString("ComputerConnection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ComputerConnectionColonParameter() As String
        Get
            Return ResourceManager.GetString("ComputerConnectionColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ComputerConnections() As String
        Get
            Return ResourceManager.GetString("ComputerConnections", resourceCulture)
        End Get
    End Property

End Class
End Namespace
