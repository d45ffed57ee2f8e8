Namespace Language
    Partial Public Class Literals

        '''<summary>
        '''  Busca una cadena traducida similar a The pivot table only allows one indicator whe it is shown with two dimensions.
        '''</summary>
        Public Shared ReadOnly Property ThePivotTableOnlyAllowsOneIndicatorWheItIsShownWithTwoDimensions() As String
            Get
                ' Every property in this class follows this pattern, and the same rules apply to
                ' each. The literal key must equal the resource entry's name character for
                ' character. ResourceManager matches names case-sensitively unless its IgnoreCase
                ' is turned on. The key is a separate string from the property name, so renaming
                ' the property leaves the entry untouched, and changing only the key makes the
                ' lookup miss. A missing key returns Nothing rather than throwing. Passing that to
                ' String.Format fails with ArgumentNullException, and concatenating it just drops
                ' the text. MissingManifestResourceException is raised only when no resource set
                ' is found for the culture or any fallback. Nothing is cached in the property, so
                ' each read repeats the lookup with the culture in force at that moment.
                ' ResourceManager keeps the resource sets it has loaded, so repeated reads stay
                ' cheap.
                Return ResourceManager.GetString("ThePivotTableOnlyAllowsOneIndicatorWheItIsShownWithTwoDimensions", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The port of parameter between quotes is the management port.
        '''</summary>
        Public Shared ReadOnly Property ThePortOfParameterBetweenQuotesIsTheManagementPort() As String
            Get
                ' The key carries no hint of where a value goes in the message. Placement is
                ' defined only by the translated text in each culture, so every translation must
                ' keep the same insertion points that callers fill.
                Return ResourceManager.GetString("ThePortOfParameterBetweenQuotesIsTheManagementPort", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The primary key is out of sync.
        '''</summary>
        Public Shared ReadOnly Property ThePrimaryKeyIsOutOfSync() As String
            Get
                Return ResourceManager.GetString("ThePrimaryKeyIsOutOfSync", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The primary key of parameter between quotes is not well defined, duplicate records appear..
        '''</summary>
        Public Shared ReadOnly Property ThePrimaryKeyOfParameterBetweenQuotesIsNotWellDefinedDuplicateRecordsAppear() As String
            Get
                ' The key drops the message's final clause. Keys here are identifiers, not copies
                ' of the text, so rewording the message in the resource file needs no change to
                ' this line.
                Return ResourceManager.GetString("ThePrimaryKeyOfParameterBetweenQuotesIsNotWellDefinedDuplicateRecordsAppear", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The procedure has been created successfully.
        '''</summary>
        Public Shared ReadOnly Property TheProcedureHasBeenCreatedSuccessfully() As String
            Get
                Return ResourceManager.GetString("TheProcedureHasBeenCreatedSuccessfully", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The procedure parameter between quotes has not been found; check no error in file where is defined..
        '''</summary>
        Public Shared ReadOnly Property TheProcedureParameterBetweenQuotesHasNotBeenFoundCheckNoErrorInFileWhereIsDefined() As String
            Get
                Return ResourceManager.GetString("TheProcedureParameterBetweenQuotesHasNotBeenFoundCheckNoErrorInFileWhereIsDefined", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The profile parameter already exists; do you want to overwrite it?.
        '''</summary>
        Public Shared ReadOnly Property TheProfileParameterAlreadyExistsDoYouWantToOverwriteIt() As String
            Get
                Return ResourceManager.GetString("TheProfileParameterAlreadyExistsDoYouWantToOverwriteIt", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The project has been modified by external application; at this time is recommended close and reopen project.
        '''</summary>
        Public Shared ReadOnly Property TheProjectHasBeenModifiedByExternalApplicationAtThisTimeIsRecommendedCloseAndReopenProject() As String
            Get
                ' The key is split only to keep the line short. Both parts are constants, so they
                ' join at compile time with no separator: "…CloseAndReopen" & "Project" gives
                ' "…CloseAndReopenProject", the same as the property name. A space or line break
                ' inside either literal would become part of the key, and the lookup would return
                ' Nothing.
                Return ResourceManager.GetString("TheProjectHasBeenModifiedByExternalApplicationAtThisTimeIsRecommendedCloseAndReopen" &
                        "Project", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The property parameter between quotes not exists in model (parameter between parentheses)..
        '''</summary>
        Public Shared ReadOnly Property ThePropertyParameterBetweenQuotesNotExistsInModelParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("ThePropertyParameterBetweenQuotesNotExistsInModelParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The property parameter between quotes not exists in (parameter between quotes) (parentheses) ViewModel: (parameter between quotes)..
        '''</summary>
        Public Shared ReadOnly Property ThePropertyParameterBetweenQuotesNotExistsInParameterBetweenQuotesParenthesesViewModelColonParameterBetweenQuotes() As String
            Get
                ' The two literals join with nothing between them: "…ParenthesesViewMo" &
                ' "delColonParameterBetweenQuotes" gives
                ' "…ParenthesesViewModelColonParameterBetweenQuotes". The break falls mid-word, so
                ' neither half is a valid key on its own. Any edit must keep the joined result
                ' equal to the resource entry's name.
                Return ResourceManager.GetString("ThePropertyParameterBetweenQuotesNotExistsInParameterBetweenQuotesParenthesesViewMo" &
                        "delColonParameterBetweenQuotes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The property parameter is read only.
        '''</summary>
        Public Shared ReadOnly Property ThePropertyParameterIsReadOnly() As String
            Get
                ' This key and the two that follow hold closely related read-only messages as
                ' separate entries. Each entry is translated on its own, so changing the wording
                ' of one in any culture leaves the other two as they were.
                Return ResourceManager.GetString("ThePropertyParameterIsReadOnly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The property parameter is read-only and cannot be set by binding.
        '''</summary>
        Public Shared ReadOnly Property ThePropertyParameterIsReadOnlyAndCannotBeSetByBinding() As String
            Get
                Return ResourceManager.GetString("ThePropertyParameterIsReadOnlyAndCannotBeSetByBinding", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The property parameter is read-only and its value cannot be set externally.
        '''</summary>
        Public Shared ReadOnly Property ThePropertyParameterIsReadOnlyAndItsValueCannotBeSetExternally() As String
            Get
                Return ResourceManager.GetString("ThePropertyParameterIsReadOnlyAndItsValueCannotBeSetExternally", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The query at least needs the following columns:.
        '''</summary>
        Public Shared ReadOnly Property TheQueryAtLeastNeedsTheFollowingColumnsColon() As String
            Get
                ' The key ends in Colon, matching text that ends with a colon. Callers are
                ' expected to append the column list after this text, so a translation should end
                ' where the appended list reads naturally.
                Return ResourceManager.GetString("TheQueryAtLeastNeedsTheFollowingColumnsColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The query generated by the agent is invalid.
        '''</summary>
        Public Shared ReadOnly Property TheQueryGeneratedByTheAgentIsInvalid() As String
            Get
                Return ResourceManager.GetString("TheQueryGeneratedByTheAgentIsInvalid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The query is empty.
        '''</summary>
        Public Shared ReadOnly Property TheQueryIsEmpty() As String
            Get
                Return ResourceManager.GetString("TheQueryIsEmpty", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The query of datainput values is not correct (parameter)..
        '''</summary>
        Public Shared ReadOnly Property TheQueryOfDatainputValuesIsNotCorrectParameter() As String
            Get
                Return ResourceManager.GetString("TheQueryOfDatainputValuesIsNotCorrectParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The query should return the columns (parameter); these columns indicate respectively the date, the message, whether the upload completed successfully and duration..
        '''</summary>
        Public Shared ReadOnly Property TheQueryShouldReturnTheColumnsParameterTheseColumnsIndicateRespectivelyTheDateTheMessageWhetherTheUploadCompletedSuccessfullyAndDuration() As String
            Get
                ' The split lands inside "Message": "…TheDateTheMes" &
                ' "sageWhetherTheUploadCompletedSuccessfullyAndDuration" rejoins at compile time
                ' into the full key. Reflowing these two literals is safe only if the joined
                ' string stays identical.
                Return ResourceManager.GetString("TheQueryShouldReturnTheColumnsParameterTheseColumnsIndicateRespectivelyTheDateTheMes" &
                        "sageWhetherTheUploadCompletedSuccessfullyAndDuration", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The reading is interrupted as the only interest is obtaining the schema (parenthesesrows read: parameter).
        '''</summary>
        Public Shared ReadOnly Property TheReadingIsInterruptedAsTheOnlyInterestIsObtainingTheSchemaParenthesesRowsReadParameter() As String
            Get
                ' Joined at compile time: "…ParenthesesRowsReadParam" & "eter" gives
                ' "…ParenthesesRowsReadParameter". The second literal is only four characters, and
                ' dropping or retyping it would shorten the key and miss the entry.
                Return ResourceManager.GetString("TheReadingIsInterruptedAsTheOnlyInterestIsObtainingTheSchemaParenthesesRowsReadParam" &
                        "eter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are endpoints with ambiguous routes:.
        '''</summary>
        Public Shared ReadOnly Property ThereAreEndpointsWithAmbiguousRoutes() As String
            Get
                ' Text ending in a colon, like the Colon keys, is a prefix: the caller adds the
                ' list of conflicting endpoints after it.
                Return ResourceManager.GetString("ThereAreEndpointsWithAmbiguousRoutes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are no bulk jobs to run..
        '''</summary>
        Public Shared ReadOnly Property ThereAreNoBulkJobsToRun() As String
            Get
                Return ResourceManager.GetString("ThereAreNoBulkJobsToRun", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are no files in stage.
        '''</summary>
        Public Shared ReadOnly Property ThereAreNoFilesInStage() As String
            Get
                Return ResourceManager.GetString("ThereAreNoFilesInStage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are no old backups pending to delete.
        '''</summary>
        Public Shared ReadOnly Property ThereAreNoOldBackupsPendingToDelete() As String
            Get
                Return ResourceManager.GetString("ThereAreNoOldBackupsPendingToDelete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are rules defined at the folder level.
        '''</summary>
        Public Shared ReadOnly Property ThereAreRulesDefinedAtTheFolderLevel() As String
            Get
                Return ResourceManager.GetString("ThereAreRulesDefinedAtTheFolderLevel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are several records of parameter, select one.
        '''</summary>
        Public Shared ReadOnly Property ThereAreSeveralRecordsOfParameter() As String
            Get
                ' The message asks the user to pick one of several records. The key only
                ' identifies the entry, so the selection itself happens outside this class.
                Return ResourceManager.GetString("ThereAreSeveralRecordsOfParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There are too many arguments to represent the chart.
        '''</summary>
        Public Shared ReadOnly Property ThereAreTooManyArgumentsToRepresentTheChart() As String
            Get
                Return ResourceManager.GetString("ThereAreTooManyArgumentsToRepresentTheChart", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The record to delete or update was not found.
        '''</summary>
        Public Shared ReadOnly Property TheRecordToDeleteOrUpdateWasNotFound() As String
            Get
                Return ResourceManager.GetString("TheRecordToDeleteOrUpdateWasNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The reference to the panel controller has been lost.
        '''</summary>
        Public Shared ReadOnly Property TheReferenceToThePanelControllerHasBeenLost() As String
            Get
                ' These three keys differ only by Controller, Manager or nothing after Panel.
                ' Using the wrong one shows a different message without any error, since each
                ' exists as its own entry.
                Return ResourceManager.GetString("TheReferenceToThePanelControllerHasBeenLost", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The reference to the panel has been lost.
        '''</summary>
        Public Shared ReadOnly Property TheReferenceToThePanelHasBeenLost() As String
            Get
                Return ResourceManager.GetString("TheReferenceToThePanelHasBeenLost", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The reference to the panel manager has been lost.
        '''</summary>
        Public Shared ReadOnly Property TheReferenceToThePanelManagerHasBeenLost() As String
            Get
                Return ResourceManager.GetString("TheReferenceToThePanelManagerHasBeenLost", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is already a column named (parameter) in table (parameter).
        '''</summary>
        Public Shared ReadOnly Property ThereIsAlreadyAColumnNamedParameterInTableParameter() As String
            Get
                ' The summary shows two insertion points, one for the column and one for the
                ' table. Their order is fixed by each translation's text, not by the key.
                Return ResourceManager.GetString("ThereIsAlreadyAColumnNamedParameterInTableParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is an error with the query.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAnErrorWithTheQuery() As String
            Get
                Return ResourceManager.GetString("ThereIsAnErrorWithTheQuery", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is an update available.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAnUpdateAvailable() As String
            Get
                Return ResourceManager.GetString("ThereIsAnUpdateAvailable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is a problem in your installation.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAProblemInYourInstallation() As String
            Get
                Return ResourceManager.GetString("ThereIsAProblemInYourInstallation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is a problem with the endpoint (parameter between quotes):.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAProblemWithTheEndpointParameterBetweenQuotesColon() As String
            Get
                Return ResourceManager.GetString("ThereIsAProblemWithTheEndpointParameterBetweenQuotesColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is a problem with the postprocess code.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAProblemWithThePostprocessCode() As String
            Get
                Return ResourceManager.GetString("ThereIsAProblemWithThePostprocessCode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is a problem with the preprocess code.
        '''</summary>
        Public Shared ReadOnly Property ThereIsAProblemWithThePreprocessCode() As String
            Get
                Return ResourceManager.GetString("ThereIsAProblemWithThePreprocessCode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is a report with the same Guid (parameter).
        '''</summary>
        Public Shared ReadOnly Property ThereIsAReportWithTheSameGuidOfParameter() As String
            Get
                Return ResourceManager.GetString("ThereIsAReportWithTheSameGuidOfParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is a syntax error.
        '''</summary>
        Public Shared ReadOnly Property ThereIsASyntaxError() As String
            Get
                Return ResourceManager.GetString("ThereIsASyntaxError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is no default backup folder.
        '''</summary>
        Public Shared ReadOnly Property ThereIsNoDefaultBackupFolder() As String
            Get
                Return ResourceManager.GetString("ThereIsNoDefaultBackupFolder", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is no established connection at this time.
        '''</summary>
        Public Shared ReadOnly Property ThereIsNoEstablishedConnectionAtThisTime() As String
            Get
                Return ResourceManager.GetString("ThereIsNoEstablishedConnectionAtThisTime", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is no formula.
        '''</summary>
        Public Shared ReadOnly Property ThereIsNoFormula() As String
            Get
                Return ResourceManager.GetString("ThereIsNoFormula", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is not enough data to represent a chart.
        '''</summary>
        Public Shared ReadOnly Property ThereIsNotEnoughDataToRepresentAChart() As String
            Get
                Return ResourceManager.GetString("ThereIsNotEnoughDataToRepresentAChart", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There is some error in the Join definition.
        '''</summary>
        Public Shared ReadOnly Property ThereIsSomeErrorInTheJoinDefinition() As String
            Get
                Return ResourceManager.GetString("ThereIsSomeErrorInTheJoinDefinition", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The release mode has not been set.
        '''</summary>
        Public Shared ReadOnly Property TheReleaseModeHasNotBeenSet() As String
            Get
                Return ResourceManager.GetString("TheReleaseModeHasNotBeenSet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The report does not have a valid format.
        '''</summary>
        Public Shared ReadOnly Property TheReportDoesNotHaveAValidFormat() As String
            Get
                Return ResourceManager.GetString("TheReportDoesNotHaveAValidFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The reports do not use the same Catalogs.
        '''</summary>
        Public Shared ReadOnly Property TheReportsDoNotUseTheSameCatalogs() As String
            Get
                Return ResourceManager.GetString("TheReportsDoNotUseTheSameCatalogs", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The report visualization options has not been specified.
        '''</summary>
        Public Shared ReadOnly Property TheReportVisualizationOptionsHasNotBeenSpecified() As String
            Get
                Return ResourceManager.GetString("TheReportVisualizationOptionsHasNotBeenSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The report will be imported in an unexpected place.
        '''</summary>
        Public Shared ReadOnly Property TheReportWillBeImportedInAnUnexpectedPlace() As String
            Get
                Return ResourceManager.GetString("TheReportWillBeImportedInAnUnexpectedPlace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The report you are about to delete is the one that is currently active.
        '''</summary>
        Public Shared ReadOnly Property TheReportYouAreAboutToDeleteIsTheOneThatIsCurrentlyActive() As String
            Get
                Return ResourceManager.GetString("TheReportYouAreAboutToDeleteIsTheOneThatIsCurrentlyActive", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The repository does not have the remote branch correctly informed..
        '''</summary>
        Public Shared ReadOnly Property TheRepositoryDoesNotHaveTheRemoteBranchCorrectlyInformed() As String
            Get
                Return ResourceManager.GetString("TheRepositoryDoesNotHaveTheRemoteBranchCorrectlyInformed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The repository parameter was not found on GitHub..
        '''</summary>
        Public Shared ReadOnly Property TheRepositoryParameterWasNotFoundOnGitHub() As String
            Get
                Return ResourceManager.GetString("TheRepositoryParameterWasNotFoundOnGitHub", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The requested assistant does not exist (parameter between parentheses)..
        '''</summary>
        Public Shared ReadOnly Property TheRequestedAssistantDoesNotExistParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("TheRequestedAssistantDoesNotExistParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The requested conversation does not exist (parameter between parentheses)..
        '''</summary>
        Public Shared ReadOnly Property TheRequestedConversationDoesNotExistParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("TheRequestedConversationDoesNotExistParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The request to (parameter between parentheses) was resolved with the code: (parameter) (parameter)..
        '''</summary>
        Public Shared ReadOnly Property TheRequestToParameterBetweenParenthesesWasResolvedWithTheCodeColonParameterParameter() As String
            Get
                ' The summary shows three insertion points, one in parentheses and two after the
                ' colon. Every culture's text must keep all three, or the values supplied by
                ' callers will not all appear.
                Return ResourceManager.GetString("TheRequestToParameterBetweenParenthesesWasResolvedWithTheCodeColonParameterParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The ReturnUrl is not from the application: (parameter between parentheses): (parameter).
        '''</summary>
        Public Shared ReadOnly Property TheReturnUrlIsNotFromTheApplicationParameterBetweenParenthesesColonParameter() As String
            Get
                Return ResourceManager.GetString("TheReturnUrlIsNotFromTheApplicationParameterBetweenParenthesesColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error drawing the chart:.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorDrawingTheChartColon() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorDrawingTheChartColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error drawing the chart labels:.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorDrawingTheChartLabelsColon() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorDrawingTheChartLabelsColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error during object verification.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorDuringObjectVerification() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorDuringObjectVerification", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error finalizing the chart:.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorFinalizingTheChartColon() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorFinalizingTheChartColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error getting the login token.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorGettingTheLoginToken() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorGettingTheLoginToken", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error renaming the file:. Parameter.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorRenamingTheFileColonParameter() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorRenamingTheFileColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was an error updating the chart. Developers already notified..
        '''</summary>
        Public Shared ReadOnly Property ThereWasAnErrorUpdatingTheChartDevelopersAlreadyNotified() As String
            Get
                Return ResourceManager.GetString("ThereWasAnErrorUpdatingTheChartDevelopersAlreadyNotified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a There was a problem authenticating; please check your internet connection.
        '''</summary>
        Public Shared ReadOnly Property ThereWasAProblemAuthenticatingPleaseCheckYourInternetConnection() As String
            Get
                Return ResourceManager.GetString("ThereWasAProblemAuthenticatingPleaseCheckYourInternetConnection", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The searched record does not exists (parameter).
        '''</summary>
        Public Shared ReadOnly Property TheSearchedRecordDoesNotExistsParameter() As String
            Get
                Return ResourceManager.GetString("TheSearchedRecordDoesNotExistsParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The search filter contains some error.
        '''</summary>
        Public Shared ReadOnly Property TheSearchFilterContainsSomeError() As String
            Get
                Return ResourceManager.GetString("TheSearchFilterContainsSomeError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a These columns together respresents a Field..
        '''</summary>
        Public Shared ReadOnly Property TheseColumnsTogether() As String
            Get
                ' The key is much shorter than the message. Searching the resources by the visible
                ' sentence will not find it; search by this key instead.
                Return ResourceManager.GetString("TheseColumnsTogether", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a These includes rules will be taken into account when accessing the Catalog from a Sydadex server, but if the Catalog is accessed from an Agent in ortogonalMode, only the individualizing rules will be taken into account and others will be ignored..
        '''</summary>
        Public Shared ReadOnly Property TheseInheritedWulesWillBeTakenIntoAccountWhenAccessingTheCatalogFromASydadexServer() As String
            Get
                ' The key stops partway through the message, and the rest of the text lives only
                ' in the resource entry. The key must be kept exactly as written, including its
                ' spelling, because it has to match the entry's name.
                Return ResourceManager.GetString("TheseInheritedWulesWillBeTakenIntoAccountWhenAccessingTheCatalogFromASydadexServer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selected business element cannot be a filter. Select first the column..
        '''</summary>
        Public Shared ReadOnly Property TheSelectedBusinessElementCannotBeAFilter() As String
            Get
                Return ResourceManager.GetString("TheSelectedBusinessElementCannotBeAFilter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selected business element must be a filter..
        '''</summary>
        Public Shared ReadOnly Property TheSelectedBusinessElementMustBeAFilter() As String
            Get
                Return ResourceManager.GetString("TheSelectedBusinessElementMustBeAFilter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selected directory does not contain a CalendarsDatabase.
        '''</summary>
        Public Shared ReadOnly Property TheSelectedDirectoryDoesNotContainACalendarsDatabase() As String
            Get
                Return ResourceManager.GetString("TheSelectedDirectoryDoesNotContainACalendarsDatabase", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selected directory does not exists.
        '''</summary>
        Public Shared ReadOnly Property TheSelectedDirectoryDoesNotExists() As String
            Get
                Return ResourceManager.GetString("TheSelectedDirectoryDoesNotExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selected file does not contain any report.
        '''</summary>
        Public Shared ReadOnly Property TheSelectedFileDoesNotContainAnyReport() As String
            Get
                Return ResourceManager.GetString("TheSelectedFileDoesNotContainAnyReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selected file is the same one currently open..
        '''</summary>
        Public Shared ReadOnly Property TheSelectedFileIsTheSameOneCurrentlyOpen() As String
            Get
                Return ResourceManager.GetString("TheSelectedFileIsTheSameOneCurrentlyOpen", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The selection must be a database table..
        '''</summary>
        Public Shared ReadOnly Property TheSelectionMustBeADatabaseTable() As String
            Get
                Return ResourceManager.GetString("TheSelectionMustBeADatabaseTable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The sentence must be a JSON sentence.
        '''</summary>
        Public Shared ReadOnly Property TheSentenceMustBeAJsonSentence() As String
            Get
                Return ResourceManager.GetString("TheSentenceMustBeAJsonSentence", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The server is working correctly.
        '''</summary>
        Public Shared ReadOnly Property TheServerIsWorkingCorrectly() As String
            Get
                Return ResourceManager.GetString("TheServerIsWorkingCorrectly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The server responds with a web page (parameter) instead of the expected response.
        '''</summary>
        Public Shared ReadOnly Property TheServerRespondsWithAWebPageParameterInsteadOfTheExpectedResponse() As String
            Get
                Return ResourceManager.GetString("TheServerRespondsWithAWebPageParameterInsteadOfTheExpectedResponse", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The service cannot be marked as a Static API because some endpoints are not Get..
        '''</summary>
        Public Shared ReadOnly Property TheServiceCannotBeMarkedAsAStaticApiBecauseSomeEndpointsAreNotGet() As String
            Get
                Return ResourceManager.GetString("TheServiceCannotBeMarkedAsAStaticApiBecauseSomeEndpointsAreNotGet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The service cannot be marked as static API because some endpoint uses an incompatible property (404Verification, 401Verification, PayloadSchema or Actions)..
        '''</summary>
        Public Shared ReadOnly Property TheServiceCannotBeMarkedAsStaticApiBecauseSomeEndpointUsesAnIncompatiblePropertyParentheses404Verification401VerificationPayloadSchemaActions() As String
            Get
                ' The two constants form one key: "…IncompatiblePropertyPare" &
                ' "ntheses404Verification401VerificationPayloadSchemaActions". The digits are part
                ' of the name and must stay in the same positions in the joined string.
                Return ResourceManager.GetString("TheServiceCannotBeMarkedAsStaticApiBecauseSomeEndpointUsesAnIncompatiblePropertyPare" &
                        "ntheses404Verification401VerificationPayloadSchemaActions", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The service does not have any cached endpoints.
        '''</summary>
        Public Shared ReadOnly Property TheServiceDoesNotHaveAnyCachedEndpoints() As String
            Get
                Return ResourceManager.GetString("TheServiceDoesNotHaveAnyCachedEndpoints", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The service has not started correctly.
        '''</summary>
        Public Shared ReadOnly Property TheServiceHasNotStartedCorrectly() As String
            Get
                Return ResourceManager.GetString("TheServiceHasNotStartedCorrectly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The service is not configured to maintain a cache.
        '''</summary>
        Public Shared ReadOnly Property TheServiceIsNotConfiguredToMaintainACache() As String
            Get
                Return ResourceManager.GetString("TheServiceIsNotConfiguredToMaintainACache", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The sheet parameter has already been initialized.
        '''</summary>
        Public Shared ReadOnly Property TheSheetParameterHasAlreadyBeenInitialized() As String
            Get
                Return ResourceManager.GetString("TheSheetParameterHasAlreadyBeenInitialized", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The source Excel file not exists..
        '''</summary>
        Public Shared ReadOnly Property TheSourceExcelFileNotExists() As String
            Get
                Return ResourceManager.GetString("TheSourceExcelFileNotExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The source table must be specified.
        '''</summary>
        Public Shared ReadOnly Property TheSourceTableMustBeSpecified() As String
            Get
                Return ResourceManager.GetString("TheSourceTableMustBeSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The specfied directory does not exists (parameter between parentheses)..
        '''</summary>
        Public Shared ReadOnly Property TheSpecfiedDirectoryDoesNotExistsParameterBetweenParentheses() As String
            Get
                ' This key is spelled "Specfied", while the key at the next property is spelled
                ' "Specified". They are two unrelated entries, so a search for either spelling
                ' finds only one of them.
                Return ResourceManager.GetString("TheSpecfiedDirectoryDoesNotExistsParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The specified directory does exists.
        '''</summary>
        Public Shared ReadOnly Property TheSpecifiedDirectoryDoesExists() As String
            Get
                ' This entry and the next, both ending in DoesExists, stand apart from the
                ' DoesNotExists entries. Each one is looked up by its own key, with no shared
                ' text.
                Return ResourceManager.GetString("TheSpecifiedDirectoryDoesExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The specified file does exists.
        '''</summary>
        Public Shared ReadOnly Property TheSpecifiedFileDoesExists() As String
            Get
                Return ResourceManager.GetString("TheSpecifiedFileDoesExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The specified server url is not valid.
        '''</summary>
        Public Shared ReadOnly Property TheSpecifiedServerUrlIsNotValid() As String
            Get
                Return ResourceManager.GetString("TheSpecifiedServerUrlIsNotValid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The SQL statement is correct.
        '''</summary>
        Public Shared ReadOnly Property TheSQLStatementIsCorrect() As String
            Get
                ' "SQL" in the key is upper case. Because the match is case-sensitive,
                ' "TheSqlStatementIsCorrect" would miss this entry.
                Return ResourceManager.GetString("TheSQLStatementIsCorrect", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The staging volume is invalid, the process terminates..
        '''</summary>
        Public Shared ReadOnly Property TheStagingVolumeIsInvalid() As String
            Get
                ' The text says the process terminates, but this property only returns the
                ' message. Stopping the process is left to the caller.
                Return ResourceManager.GetString("TheStagingVolumeIsInvalid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The storage must be of type (parameter)..
        '''</summary>
        Public Shared ReadOnly Property TheStorageMustBeOfTypeParameter() As String
            Get
                Return ResourceManager.GetString("TheStorageMustBeOfTypeParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The strategies file does not exist..
        '''</summary>
        Public Shared ReadOnly Property TheStrategiesFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("TheStrategiesFileDoesNotExist", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The structure of the table (parameter between parentheses) has been updated..
        '''</summary>
        Public Shared ReadOnly Property TheStructureOfTheTableParameterBetweenParenthesesHasBeenUpdated() As String
            Get
                Return ResourceManager.GetString("TheStructureOfTheTableParameterBetweenParenthesesHasBeenUpdated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table has been created successfully.
        '''</summary>
        Public Shared ReadOnly Property TheTableHasBeenCreatedSuccessfully() As String
            Get
                Return ResourceManager.GetString("TheTableHasBeenCreatedSuccessfully", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table has the correct structure.
        '''</summary>
        Public Shared ReadOnly Property TheTableHasTheCorrectStructure() As String
            Get
                Return ResourceManager.GetString("TheTableHasTheCorrectStructure", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table is materializing. Wait few seconds and retry..
        '''</summary>
        Public Shared ReadOnly Property TheTableIsMaterializing() As String
            Get
                ' The message tells the user to retry after a short wait. No waiting or retrying
                ' happens here; the key just returns the text.
                Return ResourceManager.GetString("TheTableIsMaterializing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table must have a primary key (PK) to be able to perform a unpivot operation..
        '''</summary>
        Public Shared ReadOnly Property TheTableMustHaveAPrimaryKeyPKToBeAbleToPerformAUnpivotOperation() As String
            Get
                ' "PK" in the key is upper case and is matched exactly. The message's own wording
                ' can change in the resource file without touching this line.
                Return ResourceManager.GetString("TheTableMustHaveAPrimaryKeyPKToBeAbleToPerformAUnpivotOperation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table must have exactly one CSV column in order to perform an unpivot..
        '''</summary>
        Public Shared ReadOnly Property TheTableMustHaveExactlyOneCSVColumnInOrderToPerformAUnpivot() As String
            Get
                ' "CSV" in the key is upper case and is matched exactly.
                Return ResourceManager.GetString("TheTableMustHaveExactlyOneCSVColumnInOrderToPerformAUnpivot", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table name must be specified.
        '''</summary>
        Public Shared ReadOnly Property TheTableNameMustBeSpecified() As String
            Get
                Return ResourceManager.GetString("TheTableNameMustBeSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table (parameter between quotes) is not found in any diagram.
        '''</summary>
        Public Shared ReadOnly Property TheTableParameterBetweenQuotesIsNotFoundInAnyDiagram() As String
            Get
                Return ResourceManager.GetString("TheTableParameterBetweenQuotesIsNotFoundInAnyDiagram", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table parameter between quotes not have records, bulk is omited..
        '''</summary>
        Public Shared ReadOnly Property TheTableParameterBetweenQuotesNotHaveRecordsBulkIsOmited() As String
            Get
                Return ResourceManager.GetString("TheTableParameterBetweenQuotesNotHaveRecordsBulkIsOmited", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table (parameter) does not exist in the database.
        '''</summary>
        Public Shared ReadOnly Property TheTableParameterDoesNotExistInTheDatabase() As String
            Get
                Return ResourceManager.GetString("TheTableParameterDoesNotExistInTheDatabase", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The table structure does not correspond with the one at the database.
        '''</summary>
        Public Shared ReadOnly Property TheTableStructureDoesNotCorrespondWithTheOneAtTheDatabase() As String
            Get
                Return ResourceManager.GetString("TheTableStructureDoesNotCorrespondWithTheOneAtTheDatabase", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The target table name must be specified.
        '''</summary>
        Public Shared ReadOnly Property TheTargetTableNameMustBeSpecified() As String
            Get
                Return ResourceManager.GetString("TheTargetTableNameMustBeSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The text has been copied to clipboard.
        '''</summary>
        Public Shared ReadOnly Property TheTextHasBeenCopiedToClipboard() As String
            Get
                Return ResourceManager.GetString("TheTextHasBeenCopiedToClipboard", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The topics from (parameter) are read. Write the detectedTypes.json file..
        '''</summary>
        Public Shared ReadOnly Property TheTopicsFromParameterAreRead() As String
            Get
                Return ResourceManager.GetString("TheTopicsFromParameterAreRead", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The translation might be obsolete..
        '''</summary>
        Public Shared ReadOnly Property TheTranslationMightBeObsolete() As String
            Get
                Return ResourceManager.GetString("TheTranslationMightBeObsolete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The type (parameter between parentheses) is not enumeration.
        '''</summary>
        Public Shared ReadOnly Property TheTypeParameterBetweenParenthesesIsNotEnumeration() As String
            Get
                Return ResourceManager.GetString("TheTypeParameterBetweenParenthesesIsNotEnumeration", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The types of the model could not be deduced from (parameter between quotes): (parameter).
        '''</summary>
        Public Shared ReadOnly Property TheTypesOfTheModelCouldNotBeDeducedFromParameterBetweenQuotesColonParameter() As String
            Get
                Return ResourceManager.GetString("TheTypesOfTheModelCouldNotBeDeducedFromParameterBetweenQuotesColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The update information (UPDATE) (between parentheses) was not located..
        '''</summary>
        Public Shared ReadOnly Property TheUpdateInformationUPDATEBetweenParenthesesWasNotLocated() As String
            Get
                ' "UPDATE" in the key is upper case, unlike the rest of the name, and the match is
                ' case-sensitive. The key must keep it that way.
                Return ResourceManager.GetString("TheUpdateInformationUPDATEBetweenParenthesesWasNotLocated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The update will be installed thenext time you start (parameter).
        '''</summary>
        Public Shared ReadOnly Property TheUpdateWillBeInstalledThenextTimeYouStartParameter() As String
            Get
                Return ResourceManager.GetString("TheUpdateWillBeInstalledThenextTimeYouStartParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The upgrade code has not been set.
        '''</summary>
        Public Shared ReadOnly Property TheUpgradeCodeHasNotBeenSet() As String
            Get
                Return ResourceManager.GetString("TheUpgradeCodeHasNotBeenSet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The user groups cache has been cleared.
        '''</summary>
        Public Shared ReadOnly Property TheUserGroupsCacheHasBeenCleared() As String
            Get
                Return ResourceManager.GetString("TheUserGroupsCacheHasBeenCleared", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The user is authenticated but is not active in this application. You should consult the system administrator (userId: parameter)..
        '''</summary>
        Public Shared ReadOnly Property TheUserIsAuthenticatedButIsNotActiveInThisApplicationYouShouldConsultTheSystemAdministratorParenthesesUserIdParameter() As String
            Get
                ' Rejoined at compile time: "…ConsultTheSystemAdminis" &
                ' "tratorParenthesesUserIdParameter" gives
                ' "…ConsultTheSystemAdministratorParenthesesUserIdParameter". The split falls
                ' inside a word, so both halves must be edited together.
                Return ResourceManager.GetString("TheUserIsAuthenticatedButIsNotActiveInThisApplicationYouShouldConsultTheSystemAdminis" &
                        "tratorParenthesesUserIdParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The user name must be entered..
        '''</summary>
        Public Shared ReadOnly Property TheUserNameMustBeEntered() As String
            Get
                Return ResourceManager.GetString("TheUserNameMustBeEntered", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The users cache of ActiveDirectory (what was valid since (parameter)), has been cleared..
        '''</summary>
        Public Shared ReadOnly Property TheUsersCacheOfActiveDirectoryWhatWasValidSinceParameterHasBeenCleared() As String
            Get
                Return ResourceManager.GetString("TheUsersCacheOfActiveDirectoryWhatWasValidSinceParameterHasBeenCleared", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The users table is not defined..
        '''</summary>
        Public Shared ReadOnly Property TheUsersTableIsNotDefined() As String
            Get
                Return ResourceManager.GetString("TheUsersTableIsNotDefined", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The usess does not belong to any group.
        '''</summary>
        Public Shared ReadOnly Property TheUsesDoesNotBelongToAnyGroup() As String
            Get
                ' The key text differs from the wording in the summary. The key, not the displayed
                ' sentence, ties this property to its resource entry.
                Return ResourceManager.GetString("TheUsesDoesNotBelongToAnyGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The value is not a valid Github address (parameter between parentheses)..
        '''</summary>
        Public Shared ReadOnly Property TheValueIsNotAValidGithubAddressParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("TheValueIsNotAValidGithubAddressParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The value of parameter has not been specified.
        '''</summary>
        Public Shared ReadOnly Property TheValueOfParameterHasNotBeenSpecified() As String
            Get
                Return ResourceManager.GetString("TheValueOfParameterHasNotBeenSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The view has been created successfully.
        '''</summary>
        Public Shared ReadOnly Property TheViewHasBeenCreatedSuccessfully() As String
            Get
                Return ResourceManager.GetString("TheViewHasBeenCreatedSuccessfully", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The view (parameter) cannot be processed in a parallel way..
        '''</summary>
        Public Shared ReadOnly Property TheViewParameterDoesNotSupportParallelExecution() As String
            Get
                ' The key says DoesNotSupportParallelExecution, while the message says the view
                ' cannot be processed in a parallel way. Only the key has to match the resource
                ' entry.
                Return ResourceManager.GetString("TheViewParameterDoesNotSupportParallelExecution", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The Where clause cannot be empty. Write the correct syntax o click the Accept button to dismiss the operation..
        '''</summary>
        Public Shared ReadOnly Property TheWhereClauseCannotBeEmpty() As String
            Get
                ' The message refers to an Accept button. Matching that label to the dialog is up
                ' to the translation, since this property does no more than look up the key.
                Return ResourceManager.GetString("TheWhereClauseCannotBeEmpty", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The wixobj file has not been generated.
        '''</summary>
        Public Shared ReadOnly Property TheWixobjFileHasNotBeenGenerated() As String
            Get
                Return ResourceManager.GetString("TheWixobjFileHasNotBeenGenerated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The workflow uses files that do not exist: (parameter)..
        '''</summary>
        Public Shared ReadOnly Property TheWorkflowUsesFilesThatDoNotExistColonParameter() As String
            Get
                Return ResourceManager.GetString("TheWorkflowUsesFilesThatDoNotExistColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The workflow uses tables or procedures that the project does not define: (parameter)..
        '''</summary>
        Public Shared ReadOnly Property TheWorkflowUsesTablesOrProceduresThatTheProjectDoesNotDefineColonParameter() As String
            Get
                Return ResourceManager.GetString("TheWorkflowUsesTablesOrProceduresThatTheProjectDoesNotDefineColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The wxs file has not been generated.
        '''</summary>
        Public Shared ReadOnly Property TheWxsFileHasNotBeenGenerated() As String
            Get
                Return ResourceManager.GetString("TheWxsFileHasNotBeenGenerated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a They are tables that will not be included in the queries for yhis indicator (parentheses), even if they are compatible and are part of same diagram..
        '''</summary>
        Public Shared ReadOnly Property TheyAreTablesThatWillNotBeIncludedInTheQueriesForYhisIndicatorParenthesesEvenIfTheyAreCompatibleAndArePartOfSameDiagram() As String
            Get
                ' The two literals combine into one key: "…EvenIfTheyA" &
                ' "reCompatibleAndArePartOfSameDiagram" gives
                ' "…EvenIfTheyAreCompatibleAndArePartOfSameDiagram". Whatever spelling appears in
                ' the first part must be kept, because the resource entry uses the same name.
                Return ResourceManager.GetString("TheyAreTablesThatWillNotBeIncludedInTheQueriesForYhisIndicatorParenthesesEvenIfTheyA" &
                        "reCompatibleAndArePartOfSameDiagram", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a The Zip not contains compressed folder (parameter between parentheses)..
        '''</summary>
        Public Shared ReadOnly Property TheZipNotContainsCompressedFolderParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("TheZipNotContainsCompressedFolderParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a Thinking...
        '''</summary>
        Public Shared ReadOnly Property ThinkingElipsis() As String
            Get
                Return ResourceManager.GetString("ThinkingElipsis", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This action does not contain any property that could be modified.
        '''</summary>
        Public Shared ReadOnly Property ThisActionDoesNotContainAnyPropertyThatCouldBeModified() As String
            Get
                Return ResourceManager.GetString("ThisActionDoesNotContainAnyPropertyThatCouldBeModified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This Catalog does not have any snowflake.
        '''</summary>
        Public Shared ReadOnly Property ThisCatalogDoesNotHaveAnySnowflake() As String
            Get
                Return ResourceManager.GetString("ThisCatalogDoesNotHaveAnySnowflake", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This chart can only be constructed from a geographical dimension and an indicator..
        '''</summary>
        Public Shared ReadOnly Property ThisChartCanOnlyBeConstructedFromAGrographicalDimensionAndAnIndicator() As String
            Get
                Return ResourceManager.GetString("ThisChartCanOnlyBeConstructedFromAGrographicalDimensionAndAnIndicator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This chart only allows one indicator.
        '''</summary>
        Public Shared ReadOnly Property ThisChartOnlyAllowsOneIndicator() As String
            Get
                Return ResourceManager.GetString("ThisChartOnlyAllowsOneIndicator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This chart requires an indicator.
        '''</summary>
        Public Shared ReadOnly Property ThisChartRequiresAnIndicator() As String
            Get
                Return ResourceManager.GetString("ThisChartRequiresAnIndicator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This chart requires at least one dimension.
        '''</summary>
        Public Shared ReadOnly Property ThisChartRequiresAtLeastOneDimension() As String
            Get
                Return ResourceManager.GetString("ThisChartRequiresAtLeastOneDimension", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This code has been automatically generated by SydadexApi (parentheses); it should not be modified manually.
        '''</summary>
        Public Shared ReadOnly Property ThisCodeHasBeenAutomaticallyGeneratedBySydadexApiParenthesesItShouldNotBeModifiedManually() As String
            Get
                ' Concatenated at compile time: "…ShouldNotBeModifiedManual" & "ly" gives
                ' "…ShouldNotBeModifiedManually". The trailing "ly" is easy to lose when
                ' reformatting, and losing it turns a working lookup into Nothing.
                Return ResourceManager.GetString("ThisCodeHasBeenAutomaticallyGeneratedBySydadexApiParenthesesItShouldNotBeModifiedManual" &
                        "ly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This document is protected with password.
        '''</summary>
        Public Shared ReadOnly Property ThisDocumentIsProtectedWithPassword() As String
            Get
                Return ResourceManager.GetString("ThisDocumentIsProtectedWithPassword", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This engine does not support bulk load. It will be inserted row by row.
        '''</summary>
        Public Shared ReadOnly Property ThisEngineDoesNotSupportBulkLoadItWillBeInsertedRowByRow() As String
            Get
                Return ResourceManager.GetString("ThisEngineDoesNotSupportBulkLoadItWillBeInsertedRowByRow", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This file type cannot be edited with SydadexEtl.
        '''</summary>
        Public Shared ReadOnly Property ThisFileTypeCannotBeEditedWithSydadexEtl() As String
            Get
                Return ResourceManager.GetString("ThisFileTypeCannotBeEditedWithSydadexEtl", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This filter applies all sheets.
        '''</summary>
        Public Shared ReadOnly Property ThisFilterAppliesAllSheets() As String
            Get
                Return ResourceManager.GetString("ThisFilterAppliesAllSheets", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This filter applies only this sheet: (parameter).
        '''</summary>
        Public Shared ReadOnly Property ThisFilterAppliesOnlyThisSheetColonParameter() As String
            Get
                Return ResourceManager.GetString("ThisFilterAppliesOnlyThisSheetColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This filter applies to the following sheets: (parameter)..
        '''</summary>
        Public Shared ReadOnly Property ThisFilterAppliesToTheFollowingSheetsColonParameter() As String
            Get
                Return ResourceManager.GetString("ThisFilterAppliesToTheFollowingSheetsColonParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This filter does not apply any sheet.
        '''</summary>
        Public Shared ReadOnly Property ThisFilterDoesNotApplyAnySheet() As String
            Get
                Return ResourceManager.GetString("ThisFilterDoesNotApplyAnySheet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This information is shared.
        '''</summary>
        Public Shared ReadOnly Property ThisInformationIsShared() As String
            Get
                Return ResourceManager.GetString("ThisInformationIsShared", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This is a sample text, you can add tables to the mail content using the button &quot;Tables between quotes&quot;.
        '''</summary>
        Public Shared ReadOnly Property ThisIsASampleTextYouCanAddTablesToTheMailContentUsingTheButtonTablesBetweenQuotes() As String
            Get
                ' The summary shows the quotes as &quot; only because it is XML documentation. The
                ' resource text itself holds ordinary double quotes around the button label.
                Return ResourceManager.GetString("ThisIsASampleTextYouCanAddTablesToTheMailContentUsingTheButtonTablesBetweenQuotes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This item is not translated into (parameter).
        '''</summary>
        Public Shared ReadOnly Property ThisItemIsNotTranslatedIntoParameter() As String
            Get
                Return ResourceManager.GetString("ThisItemIsNotTranslatedIntoParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a This job has no action defined.
        '''</summary>
        Public Shared ReadOnly Property ThisJobHasNoActionDefined() As String
            Get
                Return ResourceManager.GetString("ThisJobHasNoActionDefined", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
