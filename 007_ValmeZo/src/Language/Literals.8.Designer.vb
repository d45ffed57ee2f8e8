Option Strict Off
Option Explicit On

Imports System


Namespace Language
    
    Partial Public Class Literals
        
        Public Shared ReadOnly Property ThisJoinHasNotBeenVerified() As String
            Get
                Return ResourceManager.GetString("ThisJoinHasNotBeenVerified", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisJoinHasReferentialIntegrityInDatabase() As String
            Get
                Return ResourceManager.GetString("ThisJoinHasReferentialIntegrityInDatabase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisJoinHasReferentialIntegrityInTheDatabaseItsCorrectionIsAssured() As String
            Get
                Return ResourceManager.GetString("ThisJoinHasReferentialIntegrityInTheDatabaseItsCorrectionIsAssured", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisJoinIsMarkedToNotCheck() As String
            Get
                Return ResourceManager.GetString("ThisJoinIsMarkedToNotCheck", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisJoinMustNotBeVerified() As String
            Get
                Return ResourceManager.GetString("ThisJoinMustNotBeVerified", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisLogHasNotBeenSaved() As String
            Get
                Return ResourceManager.GetString("ThisLogHasNotBeenSaved", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisMapAtMostAcceptsTwoDimensions() As String
            Get
                Return ResourceManager.GetString("ThisMapAtMostAcceptsTwoDimensions", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisMonth() As String
            Get
                Return ResourceManager.GetString("ThisMonth", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisPanelCannotBeExportedInCardsMode() As String
            Get
                Return ResourceManager.GetString("ThisPanelCannotBeExportedInCardsMode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisRecordBelongsAnotherDatabase() As String
            Get
                Return ResourceManager.GetString("ThisRecordBelongsAnotherDatabase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisReportDoesNotHasCatalogSpecifyTheCatalogInOrderToUseTheReport() As String
            Get
                Return ResourceManager.GetString("ThisReportDoesNotHasCatalogSpecifyTheCatalogInOrderToUseTheReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisResultHasBeenObtainedBefore() As String
            Get
                Return ResourceManager.GetString("ThisResultHasBeenObtainedBefore", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisScriptCreatesTheFollowingTablesColon() As String
            Get
                Return ResourceManager.GetString("ThisScriptCreatesTheFollowingTablesColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisSettingOnlyAffectsLocalOperationWhenTheCatalogIsAccessedFromSydadexServerTheAuthenticationModeIsDefinedInServerConfiguration() As String
            Get
                Return ResourceManager.GetString("ThisSettingOnlyAffectsLocalOperationWhenTheCatalogIsAccessedFromSydadexServerTheAuthentic" &
                        "ationModeIsDefinedInServerConfiguration", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisTypeNotInheritDatabase() As String
            Get
                Return ResourceManager.GetString("ThisTypeNotInheritDatabase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisVersionIsTooOldConsultWithYourSystemAdministratorToInstallANewerVersionOfSydadex() As String
            Get
                Return ResourceManager.GetString("ThisVersionIsTooOldConsultWithYourSystemAdministratorToInstallANewerVersionOfSydadex", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisVersionOfBellaLinIsTooOldToConnectToThisServer() As String
            Get
                Return ResourceManager.GetString("ThisVersionOfBellaLinIsTooOldToConnectToThisServer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisVersionWillExpireOnParameterYouShouldUpdateTheProductToAvoidServiceInterruption() As String
            Get
                Return ResourceManager.GetString("ThisVersionWillExpireOnParameterYouShouldUpdateTheProductToAvoidServiceInterruption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisViewCannotBeRepresentedBecauseIndicatorReturnsNonNumericalData() As String
            Get
                Return ResourceManager.GetString("ThisViewCannotBeRepresentedBecauseIndicatorReturnsNonNumericalData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisViewCanOnlyBeUsedWithTheUseMirrorYesOption() As String
            Get
                Return ResourceManager.GetString("ThisViewCanOnlyBeUsedWithTheUseMirrorYesOption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWeek() As String
            Get
                Return ResourceManager.GetString("ThisWeek", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TIFFImage() As String
            Get
                Return ResourceManager.GetString("TIFFImage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Time() As String
            Get
                Return ResourceManager.GetString("Time", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeElapsedColon() As String
            Get
                Return ResourceManager.GetString("TimeElapsedColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Timeline() As String
            Get
                Return ResourceManager.GetString("Timeline", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeoutSecondsBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("TimeoutSecondsBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeTable() As String
            Get
                Return ResourceManager.GetString("TimeTable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeTableFieldsOrderUsageInformation() As String
            Get
                Return ResourceManager.GetString("TimeTableFieldsOrderUsageInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeTableUsageInformation() As String
            Get
                Return ResourceManager.GetString("TimeTableUsageInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString("Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TitleBetweenHyphensExecutionUpperCase() As String
            Get
                Return ResourceManager.GetString("TitleBetweenHyphensExecutionUpperCase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TitleColon() As String
            Get
                Return ResourceManager.GetString("TitleColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TmpFiles() As String
            Get
                Return ResourceManager.GetString("TmpFiles", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Today() As String
            Get
                Return ResourceManager.GetString("Today", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToDocumentCatalogMustEstablishTheLocationOfDocumentationFilesFromCatalogProperties() As String
            Get
                Return ResourceManager.GetString("ToDocumentCatalogMustEstablishTheLocationOfDocumentationFilesFromCatalogProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToGenerateTheGanttChartItIsNecessaryToIdentifyTheMeaningOfTheQueryColumns() As String
            Get
                Return ResourceManager.GetString("ToGenerateTheGanttChartItIsNecessaryToIdentifyTheMeaningOfTheQueryColumns", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Top() As String
            Get
                Return ResourceManager.GetString("Top", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TopColon() As String
            Get
                Return ResourceManager.GetString("TopColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TopLeft() As String
            Get
                Return ResourceManager.GetString("TopLeft", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TopRight() As String
            Get
                Return ResourceManager.GetString("TopRight", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalDuration() As String
            Get
                Return ResourceManager.GetString("TotalDuration", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalReadingsColonParameter() As String
            Get
                Return ResourceManager.GetString("TotalReadingsColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalReadingsFastBetweenParenthesesColonParameter() As String
            Get
                Return ResourceManager.GetString("TotalReadingsFastBetweenParenthesesColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalReadingsRereadBetweenParenthesesColonParameter() As String
            Get
                Return ResourceManager.GetString("TotalReadingsRereadBetweenParenthesesColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Translate() As String
            Get
                Return ResourceManager.GetString("Translate", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TranslateAll() As String
            Get
                Return ResourceManager.GetString("TranslateAll", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TranslatedByGoogle() As String
            Get
                Return ResourceManager.GetString("TranslatedByGoogle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Translation() As String
            Get
                Return ResourceManager.GetString("Translation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TranslationColon() As String
            Get
                Return ResourceManager.GetString("TranslationColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TranspilesASentence() As String
            Get
                Return ResourceManager.GetString("TranspilesASentence", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TryToOpenTheDocumentFromTheBellaLinFileOpenMenu() As String
            Get
                Return ResourceManager.GetString("TryToOpenTheDocumentFromTheBellaLinFileOpenMenu", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TryTranslateItemOnSavingColon() As String
            Get
                Return ResourceManager.GetString("TryTranslateItemOnSavingColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Type() As String
            Get
                Return ResourceManager.GetString("Type", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TypeColon() As String
            Get
                Return ResourceManager.GetString("TypeColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnauthorizedAccessToTheCatalog() As String
            Get
                Return ResourceManager.GetString("UnauthorizedAccessToTheCatalog", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UndefinedCatalogInQueryExceptionMessage() As String
            Get
                Return ResourceManager.GetString("UndefinedCatalogInQueryExceptionMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UndefinedChartType() As String
            Get
                Return ResourceManager.GetString("UndefinedChartType", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UndefinedVariableInDictionaryKeyColonParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("UndefinedVariableInDictionaryKeyColonParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedError() As String
            Get
                Return ResourceManager.GetString("UnexpectedError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedErrorDuringExecution() As String
            Get
                Return ResourceManager.GetString("UnexpectedErrorDuringExecution", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedErrorDuringPostToNorterenParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("UnexpectedErrorDuringPostToNorterenParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedErrorOccurredWhileExecutingQuery() As String
            Get
                Return ResourceManager.GetString("UnexpectedErrorOccurredWhileExecutingQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedErrorTheCatalogOfTheQueryHasNotBeenLocated() As String
            Get
                Return ResourceManager.GetString("UnexpectedErrorTheCatalogOfTheQueryHasNotBeenLocated", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedErrorWhileDeserializingFileParameter() As String
            Get
                Return ResourceManager.GetString("UnexpectedErrorWhileDeserializingFileParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedProblemCreatingFKBetweenParameterAndParameter() As String
            Get
                Return ResourceManager.GetString("UnexpectedProblemCreatingFKBetweenParameterAndParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedProblemLoadingParameter() As String
            Get
                Return ResourceManager.GetString("UnexpectedProblemLoadingParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedProblemReadingDeclarationsFileParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("UnexpectedProblemReadingDeclarationsFileParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnexpectedProblemSavingParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("UnexpectedProblemSavingParameterBetweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownArgumentColon() As String
            Get
                Return ResourceManager.GetString("UnknownArgumentColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownParenthesesReleaseParameter() As String
            Get
                Return ResourceManager.GetString("UnknownParenthesesReleaseParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnrecognizedActionOrJob() As String
            Get
                Return ResourceManager.GetString("UnrecognizedActionOrJob", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnreportedQuery() As String
            Get
                Return ResourceManager.GetString("UnreportedQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnsupportedDataTypeColonParameter() As String
            Get
                Return ResourceManager.GetString("UnsupportedDataTypeColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnsupportedDotNetTypeInBulkToParameterColonParameter() As String
            Get
                Return ResourceManager.GetString("UnsupportedDotNetTypeInBulkToParameterColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnzippedNUPKGIntoParameter() As String
            Get
                Return ResourceManager.GetString("UnzippedNUPKGIntoParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnzippingFilesElipsis() As String
            Get
                Return ResourceManager.GetString("UnzippingFilesElipsis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Up() As String
            Get
                Return ResourceManager.GetString("Up", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Update() As String
            Get
                Return ResourceManager.GetString("Update", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAll() As String
            Get
                Return ResourceManager.GetString("UpdateAll", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAlreadyDownloadedCloseAndReopenParameterToApplyChanges() As String
            Get
                Return ResourceManager.GetString("UpdateAlreadyDownloadedCloseAndReopenParameterToApplyChanges", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAUsersInformation() As String
            Get
                Return ResourceManager.GetString("UpdateAUsersInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAutomatically() As String
            Get
                Return ResourceManager.GetString("UpdateAutomatically", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCache() As String
            Get
                Return ResourceManager.GetString("UpdateCache", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateDate() As String
            Get
                Return ResourceManager.GetString("UpdateDate", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateDateColon() As String
            Get
                Return ResourceManager.GetString("UpdateDateColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateDetectedColonParameter() As String
            Get
                Return ResourceManager.GetString("UpdateDetectedColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateList() As String
            Get
                Return ResourceManager.GetString("UpdateList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateListOfValues() As String
            Get
                Return ResourceManager.GetString("UpdateListOfValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateNow() As String
            Get
                Return ResourceManager.GetString("UpdateNow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateQuery() As String
            Get
                Return ResourceManager.GetString("UpdateQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateReport() As String
            Get
                Return ResourceManager.GetString("UpdateReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateRepositories() As String
            Get
                Return ResourceManager.GetString("UpdateRepositories", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateRuleColonParameter() As String
            Get
                Return ResourceManager.GetString("UpdateRuleColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Updates() As String
            Get
                Return ResourceManager.GetString("Updates", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateStarts() As String
            Get
                Return ResourceManager.GetString("UpdateStarts", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateTables() As String
            Get
                Return ResourceManager.GetString("UpdateTables", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Updating() As String
            Get
                Return ResourceManager.GetString("Updating", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingEllipsis() As String
            Get
                Return ResourceManager.GetString("UpdatingEllipsis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadedBlob() As String
            Get
                Return ResourceManager.GetString("UploadedBlob", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadingParameterBetweenQuotesToParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("UploadingParameterBetweenQuotesToParameterBetweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadingParquetFileParenthesesParameterDashParameterMb() As String
            Get
                Return ResourceManager.GetString("UploadingParquetFileParenthesesParameterDashParameterMb", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlAddressColon() As String
            Get
                Return ResourceManager.GetString("UrlAddressColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlColon() As String
            Get
                Return ResourceManager.GetString("UrlColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlIncorrectFormatParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("UrlIncorrectFormatParameterBetweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlNotRecognizedAsAwsS3ValidAddressParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("UrlNotRecognizedAsAwsS3ValidAddressParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsageModeColonParameterCommand() As String
            Get
                Return ResourceManager.GetString("UsageModeColonParameterCommand", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseNorterenToAccessYourCorporateReportsInTheCloud() As String
            Get
                Return ResourceManager.GetString("UseNorterenToAccessYourCorporateReportsInTheCloud", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseSydadexAuthentication() As String
            Get
                Return ResourceManager.GetString("UseSydadexAuthentication", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseCustomSmtpServer() As String
            Get
                Return ResourceManager.GetString("UseCustomSmtpServer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseHttpsRedirection() As String
            Get
                Return ResourceManager.GetString("UseHttpsRedirection", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseInformationSchemaViews() As String
            Get
                Return ResourceManager.GetString("UseInformationSchemaViews", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property User() As String
            Get
                Return ResourceManager.GetString("User", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserAccess() As String
            Get
                Return ResourceManager.GetString("UserAccess", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserColon() As String
            Get
                Return ResourceManager.GetString("UserColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserConfigurationFolder() As String
            Get
                Return ResourceManager.GetString("UserConfigurationFolder", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserData() As String
            Get
                Return ResourceManager.GetString("UserData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserDocumentationColon() As String
            Get
                Return ResourceManager.GetString("UserDocumentationColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserEmail() As String
            Get
                Return ResourceManager.GetString("UserEmail", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserGroupsTable() As String
            Get
                Return ResourceManager.GetString("UserGroupsTable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserId() As String
            Get
                Return ResourceManager.GetString("UserId", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserIdColon() As String
            Get
                Return ResourceManager.GetString("UserIdColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserItems() As String
            Get
                Return ResourceManager.GetString("UserItems", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserListParenthesesAdministratorsOnly() As String
            Get
                Return ResourceManager.GetString("UserListParenthesesAdministratorsOnly", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserName() As String
            Get
                Return ResourceManager.GetString("UserName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsernameColon() As String
            Get
                Return ResourceManager.GetString("UsernameColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserOrGroup() As String
            Get
                Return ResourceManager.GetString("UserOrGroup", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserOrGroupColon() As String
            Get
                Return ResourceManager.GetString("UserOrGroupColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserParameter() As String
            Get
                Return ResourceManager.GetString("UserParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Users() As String
            Get
                Return ResourceManager.GetString("Users", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsersAndGroups() As String
            Get
                Return ResourceManager.GetString("UsersAndGroups", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsersColon() As String
            Get
                Return ResourceManager.GetString("UsersColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserSelection() As String
            Get
                Return ResourceManager.GetString("UserSelection", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsersOfActiveDirectoryHaveNotBeenReadYet() As String
            Get
                Return ResourceManager.GetString("UsersOfActiveDirectoryHaveNotBeenReadYet", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsersTable() As String
            Get
                Return ResourceManager.GetString("UsersTable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserTypeColon() As String
            Get
                Return ResourceManager.GetString("UserTypeColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsesInCatalogs() As String
            Get
                Return ResourceManager.GetString("UsesInCatalogs", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsesSecurityRestriction() As String
            Get
                Return ResourceManager.GetString("UsesSecurityRestriction", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseThisScreenToLimitNumberOfRecordsReturnedOrSetRankingBasedOnOneOfTheColumns() As String
            Get
                Return ResourceManager.GetString("UseThisScreenToLimitNumberOfRecordsReturnedOrSetRankingBasedOnOneOfTheColumns", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValidApiKey() As String
            Get
                Return ResourceManager.GetString("ValidApiKey", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value() As String
            Get
                Return ResourceManager.GetString("Value", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueColon() As String
            Get
                Return ResourceManager.GetString("ValueColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueLowercase() As String
            Get
                Return ResourceManager.GetString("ValueLowercase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueOfTheSubstitution() As String
            Get
                Return ResourceManager.GetString("ValueOfTheSubstitution", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Values() As String
            Get
                Return ResourceManager.GetString("Values", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValuesLowercase() As String
            Get
                Return ResourceManager.GetString("ValuesLowercase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VarDotParameterVsParameter() As String
            Get
                Return ResourceManager.GetString("VarDotParameterVsParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Variable() As String
            Get
                Return ResourceManager.GetString("Variable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Variance() As String
            Get
                Return ResourceManager.GetString("Variance", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verification() As String
            Get
                Return ResourceManager.GetString("Verification", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verification401Unauthorized() As String
            Get
                Return ResourceManager.GetString("Verification401Unauthorized", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verification403Forbidden() As String
            Get
                Return ResourceManager.GetString("Verification403Forbidden", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verification404NotFound() As String
            Get
                Return ResourceManager.GetString("Verification404NotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verifications() As String
            Get
                Return ResourceManager.GetString("Verifications", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verify() As String
            Get
                Return ResourceManager.GetString("Verify", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VerifyApiKey() As String
            Get
                Return ResourceManager.GetString("VerifyApiKey", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verifying() As String
            Get
                Return ResourceManager.GetString("Verifying", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VerifyParameter() As String
            Get
                Return ResourceManager.GetString("VerifyParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VerifyStructureFromDatabase() As String
            Get
                Return ResourceManager.GetString("VerifyStructureFromDatabase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Version() As String
            Get
                Return ResourceManager.GetString("Version", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VersionColon() As String
            Get
                Return ResourceManager.GetString("VersionColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VersionColonParameter() As String
            Get
                Return ResourceManager.GetString("VersionColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Vertical() As String
            Get
                Return ResourceManager.GetString("Vertical", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Verticals() As String
            Get
                Return ResourceManager.GetString("Verticals", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property View() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ViewName() As String
            Get
                Return ResourceManager.GetString("ViewName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ViewNameParenthesesIncludingTheSchemaColon() As String
            Get
                Return ResourceManager.GetString("ViewNameParenthesesIncludingTheSchemaColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Views() As String
            Get
                Return ResourceManager.GetString("Views", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ViewType() As String
            Get
                Return ResourceManager.GetString("ViewType", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ViewUrlPath() As String
            Get
                Return ResourceManager.GetString("ViewUrlPath", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VirtualView() As String
            Get
                Return ResourceManager.GetString("VirtualView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Visible() As String
            Get
                Return ResourceManager.GetString("Visible", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Visualization() As String
            Get
                Return ResourceManager.GetString("Visualization", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VisualizationTypeColon() As String
            Get
                Return ResourceManager.GetString("VisualizationTypeColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Warning() As String
            Get
                Return ResourceManager.GetString("Warning", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WarningText() As String
            Get
                Return ResourceManager.GetString("WarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WebManual() As String
            Get
                Return ResourceManager.GetString("WebManual", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WebPage() As String
            Get
                Return ResourceManager.GetString("WebPage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WebReport() As String
            Get
                Return ResourceManager.GetString("WebReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WeCannotSaveParameterBetweenQuotesBecauseTheFileIsReadOnlyInOrderToSaveChangesSaveReportWithNewNameInDifferentLocation() As String
            Get
                Return ResourceManager.GetString("WeCannotSaveParameterBetweenQuotesBecauseTheFileIsReadOnlyInOrderToSaveChangesSaveReportW" &
                        "ithNewNameInDifferentLocation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Week() As String
            Get
                Return ResourceManager.GetString("Week", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatAreYouDoingToday() As String
            Get
                Return ResourceManager.GetString("WhatAreYouDoingToday", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenExportingToExcelASheetWillBeCreatedForEachValueOfThisColumn() As String
            Get
                Return ResourceManager.GetString("WhenExportingToExcelASheetWillBeCreatedForEachValueOfThisColumn", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenGroupColumnsExistsNeedTospecifyOrderColumns() As String
            Get
                Return ResourceManager.GetString("WhenGroupColumnsExistsNeedTospecifyOrderColumns", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenTwoDimensionsPieChartMapsOnlySupportsOneIndicator() As String
            Get
                Return ResourceManager.GetString("WhenTwoDimensionsPieChartMapsOnlySupportsOneIndicator", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhereCommandIsOneOfTheFollowingColon() As String
            Get
                Return ResourceManager.GetString("WhereCommandIsOneOfTheFollowingColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhereToSave() As String
            Get
                Return ResourceManager.GetString("WhereToSave", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WidthColon() As String
            Get
                Return ResourceManager.GetString("WidthColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WindowsAuthentication() As String
            Get
                Return ResourceManager.GetString("WindowsAuthentication", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WithoutDataInput() As String
            Get
                Return ResourceManager.GetString("WithoutDataInput", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WithoutPropagation() As String
            Get
                Return ResourceManager.GetString("WithoutPropagation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WithoutProxy() As String
            Get
                Return ResourceManager.GetString("WithoutProxy", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WithProxy() As String
            Get
                Return ResourceManager.GetString("WithProxy", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WorkbookProperties() As String
            Get
                Return ResourceManager.GetString("WorkbookProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Workflows() As String
            Get
                Return ResourceManager.GetString("Workflows", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Workweek() As String
            Get
                Return ResourceManager.GetString("Workweek", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WouldYouLikeToDefineItNow() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeToDefineItNow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WouldYouLikeToDefineThemNow() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeToDefineThemNow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WpfApplicationLoaded() As String
            Get
                Return ResourceManager.GetString("WpfApplicationLoaded", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WrapText() As String
            Get
                Return ResourceManager.GetString("WrapText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WriteTheSelectOfTheView() As String
            Get
                Return ResourceManager.GetString("WriteTheSelectOfTheView", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XAxis() As String
            Get
                Return ResourceManager.GetString("XAxis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property XpsFiles() As String
            Get
                Return ResourceManager.GetString("XpsFiles", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YAxis() As String
            Get
                Return ResourceManager.GetString("YAxis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Year() As String
            Get
                Return ResourceManager.GetString("Year", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YearFieldColon() As String
            Get
                Return ResourceManager.GetString("YearFieldColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YearOfParameter() As String
            Get
                Return ResourceManager.GetString("YearOfParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YellowSubmarine() As String
            Get
                Return ResourceManager.GetString("YellowSubmarine", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Yesterday() As String
            Get
                Return ResourceManager.GetString("Yesterday", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YoMustSaveChangesBeforeSettingThisFileOnReadonlyMode() As String
            Get
                Return ResourceManager.GetString("YoMustSaveChangesBeforeSettingThisFileOnReadonlyMode", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
