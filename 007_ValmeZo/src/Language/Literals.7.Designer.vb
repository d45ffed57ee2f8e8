Namespace Language
Partial Public Class Literals
    
    Public Shared ReadOnly Property TheCompressedFileParameterBetweenQuotesContainsMoreThanOneFile() As String
        Get
            Return ResourceManager.GetString("TheCompressedFileParameterBetweenQuotesContainsMoreThanOneFile", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheConnectionIsNotDefined() As String
        Get
            Return ResourceManager.GetString("TheConnectionIsNotDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheConnectionParameterBetweenQuotesToAccessTheDatabaseDoesNotExistsAskWantCreateItNow() As String
        Get
            Return ResourceManager.GetString("TheConnectionParameterBetweenQuotesToAccessTheDatabaseDoesNotExistsAskWantCreateItNow", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheConnectionToSydadexServerHasBeenEstablishedSuccessfully() As String
        Get
            Return ResourceManager.GetString("TheConnectionToSydadexServerHasBeenEstablishedSuccessfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheConnectionToTheLogDatabaseHasNotBeenConfigured() As String
        Get
            Return ResourceManager.GetString("TheConnectionToTheLogDatabaseHasNotBeenConfigured", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheConnectionToTheServerHasFailed() As String
        Get
            Return ResourceManager.GetString("TheConnectionToTheServerHasFailed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheContentOfTheFileIsNotACatalog() As String
        Get
            Return ResourceManager.GetString("TheContentOfTheFileIsNotACatalog", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheContentOfTheRequestBetweenQuotesIsNotAValidJson() As String
        Get
            Return ResourceManager.GetString("TheContentOfTheRequestBetweenQuotesIsNotAValidJson", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheContentSeedHasNotBeenCreated() As String
        Get
            Return ResourceManager.GetString("TheContentSeedHasNotBeenCreated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheCredentialsAreCorrectTheUserAssociatedToThisAccountIsColonParameter() As String
        Get
            Return ResourceManager.GetString("TheCredentialsAreCorrectTheUserAssociatedToThisAccountIsColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheCredentialsAreNotCorrectColonParameter() As String
        Get
            Return ResourceManager.GetString("TheCredentialsAreNotCorrectColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheQuanoRexKeyDoesNotExistsInWindowsRegistry() As String
        Get
            Return ResourceManager.GetString("TheQuanoRexKeyDoesNotExistsInWindowsRegistry", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheQuanoRexRegistryKeyExists() As String
        Get
            Return ResourceManager.GetString("TheQuanoRexRegistryKeyExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheRenreVoStatementHasBeenCopiedToTheClipboard() As String
        Get
            Return ResourceManager.GetString("TheRenreVoStatementHasBeenCopiedToTheClipboard", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheCurrentActiveReportIsInsideTheFolderYouAreAboutToDelete() As String
        Get
            Return ResourceManager.GetString("TheCurrentActiveReportIsInsideTheFolderYouAreAboutToDelete", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheCurrentDiagramIsAlreadyUsingTheTableParameterBetweenQuotesAskWantChooseNewAliasForTableParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TheCurrentDiagramIsAlreadyUsingTheTableParameterBetweenQuotesAskWantChooseNewAliasForT" &
                    "ableParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheCurrentFieldsDoNotMatchThoseInTheDatabaseAskWantReloadThem() As String
        Get
            Return ResourceManager.GetString("TheCurrentFieldsDoNotMatchThoseInTheDatabaseAskWantReloadThem", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheCustomPropertiesOfParameterAreRead() As String
        Get
            Return ResourceManager.GetString("TheCustomPropertiesOfParameterAreRead", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDatabaseWillThenBeUpdated() As String
        Get
            Return ResourceManager.GetString("TheDatabaseWillThenBeUpdated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDataFileParameterBetweenParenthesesMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheDataFileParameterBetweenParenthesesMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDataOfTheDimensionParameterAreNotDates() As String
        Get
            Return ResourceManager.GetString("TheDataOfTheDimensionParameterAreNotDates", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDataTypeOfTheBusinessItemParameterBetweenQuotesIsNotInformed() As String
        Get
            Return ResourceManager.GetString("TheDataTypeOfTheBusinessItemParameterBetweenQuotesIsNotInformed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDataTypeParameterInColumnParameterIsNotSupportedThisColumnWillBeOmitted() As String
        Get
            Return ResourceManager.GetString("TheDataTypeParameterInColumnParameterIsNotSupportedThisColumnWillBeOmitted", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDatePickerCanOnlyBeRepresentedWithADateDimensionAndAnIndicator() As String
        Get
            Return ResourceManager.GetString("TheDatePickerCanOnlyBeRepresentedWithADateDimensionAndAnIndicator", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDeclarationFileParameterBetweenQuotesDoesNotExist() As String
        Get
            Return ResourceManager.GetString("TheDeclarationFileParameterBetweenQuotesDoesNotExist", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDeclarationFilesDefineTheVirtualViewsAndTheStrategyForSavingAuditRecordsIinTheDatabase() As String
        Get
            Return ResourceManager.GetString("TheDeclarationFilesDefineTheVirtualViewsAndTheStrategyForSavingAuditRecordsIinTheDatabas" &
                    "e", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDefaultValueIsBadlyDefined() As String
        Get
            Return ResourceManager.GetString("TheDefaultValueIsBadlyDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDefinitionContainsSyntaxError() As String
        Get
            Return ResourceManager.GetString("TheDefinitionContainsSyntaxError", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDefinitionOfTheBusinessItemParameterBetweenQuotesContainsErrors() As String
        Get
            Return ResourceManager.GetString("TheDefinitionOfTheBusinessItemParameterBetweenQuotesContainsErrors", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDemoProjectIncludesTheCodeToCreateAndLoadASmallBusinessDatamartFromAnAdventureWorksDatabaseAvailableInTheCloud() As String
        Get
            Return ResourceManager.GetString("TheDemoProjectIncludesTheCodeToCreateAndLoadASmallBusinessDatamartFromAnAdventureWorksD" &
                    "atabaseAvailableInTheCloud", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDirectoryMustBeEmpty() As String
        Get
            Return ResourceManager.GetString("TheDirectoryMustBeEmpty", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheDocumentationUrlDoesNotHaveValidFormat() As String
        Get
            Return ResourceManager.GetString("TheDocumentationUrlDoesNotHaveValidFormat", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheEmailMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheEmailMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheEndpointParameterDoesNotSupportThisMethod() As String
        Get
            Return ResourceManager.GetString("TheEndpointParameterDoesNotSupportThisMethod", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheEnvironmentFileDoesNotExists() As String
        Get
            Return ResourceManager.GetString("TheEnvironmentFileDoesNotExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheEnvironmentIsNotReadyParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("TheEnvironmentIsNotReadyParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheEulaParenthesesEndUserLicenseAgreementFileDoesNotExistsOrHasNotBeenDefined() As String
        Get
            Return ResourceManager.GetString("TheEulaParenthesesEndUserLicenseAgreementFileDoesNotExistsOrHasNotBeenDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExecutionConditionIsNotMet() As String
        Get
            Return ResourceManager.GetString("TheExecutionConditionIsNotMet", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExecutionOfParameterActionsBegins() As String
        Get
            Return ResourceManager.GetString("TheExecutionOfParameterActionsBegins", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionCannotContainAnAggregationFunction() As String
        Get
            Return ResourceManager.GetString("TheExpressionCannotContainAnAggregationFunction", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionIsNotAFilter() As String
        Get
            Return ResourceManager.GetString("TheExpressionIsNotAFilter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionIsNotCorrect() As String
        Get
            Return ResourceManager.GetString("TheExpressionIsNotCorrect", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionMustBeAFilter() As String
        Get
            Return ResourceManager.GetString("TheExpressionMustBeAFilter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionMustBeAParameter() As String
        Get
            Return ResourceManager.GetString("TheExpressionMustBeAParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionMustBeAQuery() As String
        Get
            Return ResourceManager.GetString("TheExpressionMustBeAQuery", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExpressionMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheExpressionMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheExtractionIsInterruptedTheUpdateForIssueHashtagParameterIsOldParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("TheExtractionIsInterruptedTheUpdateForIssueHashtagParameterIsOldParameterBetweenParenth" &
                    "eses", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFieldParameterDoesNotExistInTheDatabase() As String
        Get
            Return ResourceManager.GetString("TheFieldParameterDoesNotExistInTheDatabase", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFieldUsedByTheBusinessItemParameterBetweenQuotesIsNotImported() As String
        Get
            Return ResourceManager.GetString("TheFieldUsedByTheBusinessItemParameterBetweenQuotesIsNotImported", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFieldWithTheMapIdHasNotBeenConfigured() As String
        Get
            Return ResourceManager.GetString("TheFieldWithTheMapIdHasNotBeenConfigured", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileContainsErrorsAndNotPossibleToSave() As String
        Get
            Return ResourceManager.GetString("TheFileContainsErrorsAndNotPossibleToSave", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileDoesNotExists() As String
        Get
            Return ResourceManager.GetString("TheFileDoesNotExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileDoesNotExistsOrItIsNotAccessible() As String
        Get
            Return ResourceManager.GetString("TheFileDoesNotExistsOrItIsNotAccessible", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileDoesNotExistsParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("TheFileDoesNotExistsParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileDoesNotHaveTheExpectedVersion() As String
        Get
            Return ResourceManager.GetString("TheFileDoesNotHaveTheExpectedVersion", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileDoesNotOnlyContainsDeclarations() As String
        Get
            Return ResourceManager.GetString("TheFileDoesNotOnlyContainsDeclarations", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileHasBeenDecrypted() As String
        Get
            Return ResourceManager.GetString("TheFileHasBeenDecrypted", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileIsNotAsExpected() As String
        Get
            Return ResourceManager.GetString("TheFileIsNotAsExpected", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileIsNotEncrypted() As String
        Get
            Return ResourceManager.GetString("TheFileIsNotEncrypted", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileMustHaveZipExtension() As String
        Get
            Return ResourceManager.GetString("TheFileMustHaveZipExtension", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileNameAlreadyMatchesTheDefaultName() As String
        Get
            Return ResourceManager.GetString("TheFileNameAlreadyMatchesTheDefaultName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileNoLongerExists() As String
        Get
            Return ResourceManager.GetString("TheFileNoLongerExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterBetweenQuotesContainsErrorsThatPreventSavingAskCloseWithoutSaving() As String
        Get
            Return ResourceManager.GetString("TheFileParameterBetweenQuotesContainsErrorsThatPreventSavingAskCloseWithoutSaving", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterBetweenQuotesContainsSyntaxErrors() As String
        Get
            Return ResourceManager.GetString("TheFileParameterBetweenQuotesContainsSyntaxErrors", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterBetweenQuotesDoesNotExists() As String
        Get
            Return ResourceManager.GetString("TheFileParameterBetweenQuotesDoesNotExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterBetweenQuotesHasBeenModifiedFromAnotherApplicationAskWantReloadFile() As String
        Get
            Return ResourceManager.GetString("TheFileParameterBetweenQuotesHasBeenModifiedFromAnotherApplicationAskWantReloadFile", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterBetweenQuotesHasChangedSinceItWasTemporarilyExtractedForViewing() As String
        Get
            Return ResourceManager.GetString("TheFileParameterBetweenQuotesHasChangedSinceItWasTemporarilyExtractedForViewing", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterBetweenQuotesIsOpenCloseItBeforeOverwriteIt() As String
        Get
            Return ResourceManager.GetString("TheFileParameterBetweenQuotesIsOpenCloseItBeforeOverwriteIt", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileParameterIsNotInAValidLocalLocationForDuckDb() As String
        Get
            Return ResourceManager.GetString("TheFileParameterIsNotInAValidLocalLocationForDuckDb", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFileWillBeEncryptedAndEnteringThePasswordWillBeRequiredToOpenItOrModifyItsContent() As String
        Get
            Return ResourceManager.GetString("TheFileWillBeEncryptedAndEnteringThePasswordWillBeRequiredToOpenItOrModifyItsContent", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFolderDoesNotContainAValidRepositoryParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("TheFolderDoesNotContainAValidRepositoryParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFolderDoesNotExistsOrIsNotAccessible() As String
        Get
            Return ResourceManager.GetString("TheFolderDoesNotExistsOrIsNotAccessible", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFolderLowerCase() As String
        Get
            Return ResourceManager.GetString("TheFolderLowerCase", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFolderParameterBetweenQuotesAlreadyExists() As String
        Get
            Return ResourceManager.GetString("TheFolderParameterBetweenQuotesAlreadyExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFolderParameterBetweenQuotesDoesNotExist() As String
        Get
            Return ResourceManager.GetString("TheFolderParameterBetweenQuotesDoesNotExist", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFollowingFilesHaveBeenRestoredColonParameter() As String
        Get
            Return ResourceManager.GetString("TheFollowingFilesHaveBeenRestoredColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFollowingParameterFilesHaveCrossDependenciesColon() As String
        Get
            Return ResourceManager.GetString("TheFollowingParameterFilesHaveCrossDependenciesColon", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFollowingQueriesNeedAKeySinceContainSubQueries() As String
        Get
            Return ResourceManager.GetString("TheFollowingQueriesNeedAKeySinceContainSubQueries", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFollowingTablesAreOutdatedColonParameter() As String
        Get
            Return ResourceManager.GetString("TheFollowingTablesAreOutdatedColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheForeignKeyParameterBetweenQuotesHasChangedColonParameter() As String
        Get
            Return ResourceManager.GetString("TheForeignKeyParameterBetweenQuotesHasChangedColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheForeignKeyParameterBetweenQuotesNoLongerExists() As String
        Get
            Return ResourceManager.GetString("TheForeignKeyParameterBetweenQuotesNoLongerExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheForeignKeysAreNotCompletelyInSynchronized() As String
        Get
            Return ResourceManager.GetString("TheForeignKeysAreNotCompletelyInSynchronized", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFormatFileParameterBetweenParenthesesMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheFormatFileParameterBetweenParenthesesMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFrontMatterIsNotClosedWithThreeDashesBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TheFrontMatterIsNotClosedWithThreeDashesBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFunctionHasBeenCreatedSuccessfully() As String
        Get
            Return ResourceManager.GetString("TheFunctionHasBeenCreatedSuccessfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFunctionParameterRequiresTheArgumentParameterOrParameter() As String
        Get
            Return ResourceManager.GetString("TheFunctionParameterRequiresTheArgumentParameterOrParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheFunnelChartOnlySupportsOneDimensionAsMaximum() As String
        Get
            Return ResourceManager.GetString("TheFunnelChartOnlySupportsOneDimensionAsMaximum", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheGaugeCanOnlyBeRepresentedWhenThereIsOnlyOneValue() As String
        Get
            Return ResourceManager.GetString("TheGaugeCanOnlyBeRepresentedWhenThereIsOnlyOneValue", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheGeographicSqlIsBadDefined() As String
        Get
            Return ResourceManager.GetString("TheGeographicSqlIsBadDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheGitHubTokenMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheGitHubTokenMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheGroupParameterBetweenQuotesWasNotFound() As String
        Get
            Return ResourceManager.GetString("TheGroupParameterBetweenQuotesWasNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheHostHasNoAValidFormatTheSpacesAndCharactersColonBarAreNotAllowed() As String
        Get
            Return ResourceManager.GetString("TheHostHasNoAValidFormatTheSpacesAndCharactersColonBarAreNotAllowed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheHostIsInvalid() As String
        Get
            Return ResourceManager.GetString("TheHostIsInvalid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheHostParameterBetweenQuotesIsAlreadyServedByAnotherBindingParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("TheHostParameterBetweenQuotesIsAlreadyServedByAnotherBindingParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheIamRoleIsInvalid() As String
        Get
            Return ResourceManager.GetString("TheIamRoleIsInvalid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheIdFieldToLinkParameterWithMapHasNotBeenSpecifiedInTheCatalog() As String
        Get
            Return ResourceManager.GetString("TheIdFieldToLinkParameterWithMapHasNotBeenSpecifiedInTheCatalog", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheImportOfParameterBegins() As String
        Get
            Return ResourceManager.GetString("TheImportOfParameterBegins", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheIndexesAreNotInSync() As String
        Get
            Return ResourceManager.GetString("TheIndexesAreNotInSync", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheInformationIsSavedIn() As String
        Get
            Return ResourceManager.GetString("TheInformationIsSavedIn", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheInitialPromptMustContainTheWildcardParameter() As String
        Get
            Return ResourceManager.GetString("TheInitialPromptMustContainTheWildcardParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheirForeignKeyssAreAlsoCreatedColon() As String
        Get
            Return ResourceManager.GetString("TheirForeignKeyssAreAlsoCreatedColon", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheItemTypeIsVisualAidToInformNatureOfDimensionOrIndicatorItDoesNotAffectGeneratedQueriesOrDataType() As String
        Get
            Return ResourceManager.GetString("TheItemTypeIsVisualAidToInformNatureOfDimensionOrIndicatorItDoesNotAffectGeneratedQuer" &
                    "iesOrDataType", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheJobMustBeNamed() As String
        Get
            Return ResourceManager.GetString("TheJobMustBeNamed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheKeywordParameterBetweenQuotesMustBeUsedSomewhereWithinTheSkill() As String
        Get
            Return ResourceManager.GetString("TheKeywordParameterBetweenQuotesMustBeUsedSomewhereWithinTheSkill", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLatitudeFieldHasForParameterHasNotBeenSpecifiedInTheCatalog() As String
        Get
            Return ResourceManager.GetString("TheLatitudeFieldHasForParameterHasNotBeenSpecifiedInTheCatalog", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLengthFieldForPArameterHasNotBeenSpecifiedInTheCatalog() As String
        Get
            Return ResourceManager.GetString("TheLengthFieldForPArameterHasNotBeenSpecifiedInTheCatalog", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheListPropertyIsNotEnumerableType() As String
        Get
            Return ResourceManager.GetString("TheListPropertyIsNotEnumerableType", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLocationMustBeAnRemoteFile() As String
        Get
            Return ResourceManager.GetString("TheLocationMustBeAnRemoteFile", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLocationToWhichTheLinkPointsMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheLocationToWhichTheLinkPointsMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLogDatabaseDoesNotHaveTheExpectedStructure() As String
        Get
            Return ResourceManager.GetString("TheLogDatabaseDoesNotHaveTheExpectedStructure", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLogDatabaseIsAccessibleAndHasTheCorrectStructure() As String
        Get
            Return ResourceManager.GetString("TheLogDatabaseIsAccessibleAndHasTheCorrectStructure", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheLoginIsNotValidOrHasExpiredColonConnectSydadexServerAgainFromTheApplication() As String
        Get
            Return ResourceManager.GetString("TheLoginIsNotValidOrHasExpiredColonConnectSydadexServerAgainFromTheApplication", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheMainAxisCrossesZero() As String
        Get
            Return ResourceManager.GetString("TheMainAxisCrossesZero", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheManofacturerOfTheMsiCompanyBetweenParenthesesHasNotBeenInformed() As String
        Get
            Return ResourceManager.GetString("TheManofacturerOfTheMsiCompanyBetweenParenthesesHasNotBeenInformed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheMapPathForTheDimensionParameterHasNotBeenSpecifiedInTheCatalog() As String
        Get
            Return ResourceManager.GetString("TheMapPathForTheDimensionParameterHasNotBeenSpecifiedInTheCatalog", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheMaximumNumberOfRecordsCanBeIncreasedInTheDocumentPropertiesIfNecessary() As String
        Get
            Return ResourceManager.GetString("TheMaximumNumberOfRecordsCanBeIncreasedInTheDocumentPropertiesIfNecessary", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheMetadataDocumentIsNotTheApplicationsColonItsClientIdIsNotParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TheMetadataDocumentIsNotTheApplicationsColonItsClientIdIsNotParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheMetadataOfTheTableParameterCouldNotBeObtainedInDatabaseColonParameter() As String
        Get
            Return ResourceManager.GetString("TheMetadataOfTheTableParameterCouldNotBeObtainedInDatabaseColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheMsiFileHasNotBeenGenerated() As String
        Get
            Return ResourceManager.GetString("TheMsiFileHasNotBeenGenerated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameMustBeSpecified() As String
        Get
            Return ResourceManager.GetString("TheNameMustBeSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfADotNetToolIsDeclaredInParameterWithParameterColonRemoveReleaseNameEqualsParameterBetweenQuotesFromTheJob() As String
        Get
            Return ResourceManager.GetString("TheNameOfADotNetToolIsDeclaredInParameterWithParameterColonRemoveReleaseNameEqualsParame" &
                    "terBetweenQuotesFromTheJob", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheCreateMustBeParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheCreateMustBeParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheDeleteDateColumnIsNotValid() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheDeleteDateColumnIsNotValid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheEndDateColumnIsNotValid() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheEndDateColumnIsNotValid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheInsertDateColumnIsNotValid() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheInsertDateColumnIsNotValid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheStartDateColumnIsNotValid() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheStartDateColumnIsNotValid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheTableIsMissingInParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheTableIsMissingInParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNameOfTheUpdateDateColumnIsNotValid() As String
        Get
            Return ResourceManager.GetString("TheNameOfTheUpdateDateColumnIsNotValid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNamesOfTheFieldsOfThisTableHaveBeenCopiedIntoTheClipboard() As String
        Get
            Return ResourceManager.GetString("TheNamesOfTheFieldsOfThisTableHaveBeenCopiedIntoTheClipboard", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNamesOfTheTablesOfThisDatabaseHaveBeenCopiedIntoTheClipboard() As String
        Get
            Return ResourceManager.GetString("TheNamesOfTheTablesOfThisDatabaseHaveBeenCopiedIntoTheClipboard", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNamesOfTheTablesOfThisSchemeHaveBeenCopiedIntoTheClipboard() As String
        Get
            Return ResourceManager.GetString("TheNamesOfTheTablesOfThisSchemeHaveBeenCopiedIntoTheClipboard", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheNugetPackageNotHasExpectedContentParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("TheNugetPackageNotHasExpectedContentParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheObjectTypeParameterBetweenQuotesNotValidSource() As String
        Get
            Return ResourceManager.GetString("TheObjectTypeParameterBetweenQuotesNotValidSource", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ThePanelNameCannotBeLeftBlank() As String
        Get
            Return ResourceManager.GetString("ThePanelNameCannotBeLeftBlank", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ThePanelWillBeOverwrittenAskWantContinue() As String
        Get
            Return ResourceManager.GetString("ThePanelWillBeOverwrittenAskWantContinue", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParameterBetweenQuotesConnectionDoesNotExists() As String
        Get
            Return ResourceManager.GetString("TheParameterBetweenQuotesConnectionDoesNotExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParameterBetweenQuotesUrlisNotInsideTheBaseUrl() As String
        Get
            Return ResourceManager.GetString("TheParameterBetweenQuotesUrlisNotInsideTheBaseUrl", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParameterParameterHasNotBeenDefined() As String
        Get
            Return ResourceManager.GetString("TheParameterParameterHasNotBeenDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParameterParameterIsCatalogParameterAndCannotDelete() As String
        Get
            Return ResourceManager.GetString("TheParameterParameterIsCatalogParameterAndCannotDelete", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParameterProjectFilesHaveBeenReadAndParsed() As String
        Get
            Return ResourceManager.GetString("TheParameterProjectFilesHaveBeenReadAndParsed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParameterPropertyIsNotAssociatedWithAnyusinesstem() As String
        Get
            Return ResourceManager.GetString("TheParameterPropertyIsNotAssociatedWithAnyusinesstem", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParametersParametersHaveNotBeenDefined() As String
        Get
            Return ResourceManager.GetString("TheParametersParametersHaveNotBeenDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParentProcedureCannotBeNull() As String
        Get
            Return ResourceManager.GetString("TheParentProcedureCannotBeNull", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TheParentTypeIsParameterWithRenreVoColonParameter() As String
        Get
            Return ResourceManager.GetString("TheParentTypeIsParameterWithRenreVoColonParameter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ThePasswordsDoNotMatch() As String
        Get
            Return ResourceManager.GetString("ThePasswordsDoNotMatch", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ThePivotTableAsMaximumAllowsTwoDimensions() As String
        Get
            Return ResourceManager.GetString("ThePivotTableAsMaximumAllowsTwoDimensions", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ThePivotTableNeedsAnIndicator() As String
        Get
            Return ResourceManager.GetString("ThePivotTableNeedsAnIndicator", resourceCulture)
        End Get
    End Property
    
End Class
End Namespace
