Namespace Language
    
    Partial Public Class Literals
        
        Public Shared ReadOnly Property RemoveFromTheList() As String
            Get
                Return ResourceManager.GetString("RemoveFromTheList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveKey() As String
            Get
                Return ResourceManager.GetString("RemoveKey", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Rename() As String
            Get
                Return ResourceManager.GetString("Rename", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepeatedInstruction() As String
            Get
                Return ResourceManager.GetString("RepeatedInstruction", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepeatedKeyInTheSectionParameterColonParameter() As String
            Get
                Return ResourceManager.GetString("RepeatedKeyInTheSectionParameterColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepeatedSectionColonParameter() As String
            Get
                Return ResourceManager.GetString("RepeatedSectionColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Repetitions() As String
            Get
                Return ResourceManager.GetString("Repetitions", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReplaceByCalculation() As String
            Get
                Return ResourceManager.GetString("ReplaceByCalculation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReplaceWith() As String
            Get
                Return ResourceManager.GetString("ReplaceWith", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReplicateValuesInUnrelatedDimensionsExtendedGranularity() As String
            Get
                Return ResourceManager.GetString("ReplicateValuesInUnrelatedDimensionsExtendedGranularity", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Report() As String
            Get
                Return ResourceManager.GetString("Report", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReportColon() As String
            Get
                Return ResourceManager.GetString("ReportColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReportManager() As String
            Get
                Return ResourceManager.GetString("ReportManager", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReportOptionsOfTypeParameterBetweenQuotesWasExpectedButGotOptionsOfTypeParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("ReportOptionsOfTypeParameterBetweenQuotesWasExpectedButGotOptionsOfTypeParameterBe" & _
                        "tweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReportParameter() As String
            Get
                Return ResourceManager.GetString("ReportParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReportProperties() As String
            Get
                Return ResourceManager.GetString("ReportProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Reports() As String
            Get
                Return ResourceManager.GetString("Reports", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Repositories() As String
            Get
                Return ResourceManager.GetString("Repositories", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepositoriesColon() As String
            Get
                Return ResourceManager.GetString("RepositoriesColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Repository() As String
            Get
                Return ResourceManager.GetString("Repository", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepositoryClonedAtParameterParenthesesParameterInParameters() As String
            Get
                Return ResourceManager.GetString("RepositoryClonedAtParameterParenthesesParameterInParameters", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepositoryName() As String
            Get
                Return ResourceManager.GetString("RepositoryName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepositoryProperties() As String
            Get
                Return ResourceManager.GetString("RepositoryProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RepresentationMode() As String
            Get
                Return ResourceManager.GetString("RepresentationMode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Request() As String
            Get
                Return ResourceManager.GetString("Request", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Resource() As String
            Get
                Return ResourceManager.GetString("Resource", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResourceDirectoryNotExistsParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("ResourceDirectoryNotExistsParameterBetweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResourceNotFoundColon() As String
            Get
                Return ResourceManager.GetString("ResourceNotFoundColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Resources() As String
            Get
                Return ResourceManager.GetString("Resources", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResourcesManager() As String
            Get
                Return ResourceManager.GetString("ResourcesManager", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Response() As String
            Get
                Return ResourceManager.GetString("Response", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResponseObtainedInParameterMs() As String
            Get
                Return ResourceManager.GetString("ResponseObtainedInParameterMs", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestoringDatabase() As String
            Get
                Return ResourceManager.GetString("RestoringDatabase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Restriction() As String
            Get
                Return ResourceManager.GetString("Restriction", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestrictionNameColonParameter() As String
            Get
                Return ResourceManager.GetString("RestrictionNameColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Restrictions() As String
            Get
                Return ResourceManager.GetString("Restrictions", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestrictionTypeColonParameter() As String
            Get
                Return ResourceManager.GetString("RestrictionTypeColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Result() As String
            Get
                Return ResourceManager.GetString("Result", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReturnedRecords() As String
            Get
                Return ResourceManager.GetString("ReturnedRecords", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReturnTypeColon() As String
            Get
                Return ResourceManager.GetString("ReturnTypeColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Right() As String
            Get
                Return ResourceManager.GetString("Right", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RightBottom() As String
            Get
                Return ResourceManager.GetString("RightBottom", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RightColon() As String
            Get
                Return ResourceManager.GetString("RightColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RightTop() As String
            Get
                Return ResourceManager.GetString("RightTop", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RootId() As String
            Get
                Return ResourceManager.GetString("RootId", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RotationSchemeColon() As String
            Get
                Return ResourceManager.GetString("RotationSchemeColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RotationSchemeNotDefined() As String
            Get
                Return ResourceManager.GetString("RotationSchemeNotDefined", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RoutineProperties() As String
            Get
                Return ResourceManager.GetString("RoutineProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Rows() As String
            Get
                Return ResourceManager.GetString("Rows", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RowsCount() As String
            Get
                Return ResourceManager.GetString("RowsCount", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RowSubtotalLocation() As String
            Get
                Return ResourceManager.GetString("RowSubtotalLocation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RowsWithoutData() As String
            Get
                Return ResourceManager.GetString("RowsWithoutData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RtfFormat() As String
            Get
                Return ResourceManager.GetString("RtfFormat", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RunASydadexJob() As String
            Get
                Return ResourceManager.GetString("RunASydadexJob", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RunGarbageCollector() As String
            Get
                Return ResourceManager.GetString("RunGarbageCollector", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuntimeInformation() As String
            Get
                Return ResourceManager.GetString("RuntimeInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Russian() As String
            Get
                Return ResourceManager.GetString("Russian", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SampleColon() As String
            Get
                Return ResourceManager.GetString("SampleColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveAll() As String
            Get
                Return ResourceManager.GetString("SaveAll", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveAs() As String
            Get
                Return ResourceManager.GetString("SaveAs", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveConfigurationInAFolderOnComputer() As String
            Get
                Return ResourceManager.GetString("SaveConfigurationInAFolderOnComputer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveConfigurationInTheProfileOfEachUser() As String
            Get
                Return ResourceManager.GetString("SaveConfigurationInTheProfileOfEachUser", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavedParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("SavedParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavedParameterIntoParameter() As String
            Get
                Return ResourceManager.GetString("SavedParameterIntoParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveInTheCloud() As String
            Get
                Return ResourceManager.GetString("SaveInTheCloud", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveLocalLog() As String
            Get
                Return ResourceManager.GetString("SaveLocalLog", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveLocally() As String
            Get
                Return ResourceManager.GetString("SaveLocally", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveToServer() As String
            Get
                Return ResourceManager.GetString("SaveToServer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingParameterBetweenQuotesLocally() As String
            Get
                Return ResourceManager.GetString("SavingParameterBetweenQuotesLocally", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScalarQuery() As String
            Get
                Return ResourceManager.GetString("ScalarQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Scatter() As String
            Get
                Return ResourceManager.GetString("Scatter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScatterChartsAtMostAllowThreeIndicatorsInOrderToShowTheXAxysYAxisAndThickness() As String
            Get
                Return ResourceManager.GetString("ScatterChartsAtMostAllowThreeIndicatorsInOrderToShowTheXAxysYAxisAndThickness", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScatterChartsNeedAtLeastTwoIndicatorsInOrderToShowTheXAxisAndYAxis() As String
            Get
                Return ResourceManager.GetString("ScatterChartsNeedAtLeastTwoIndicatorsInOrderToShowTheXAxisAndYAxis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Schema() As String
            Get
                Return ResourceManager.GetString("Schema", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Scheme() As String
            Get
                Return ResourceManager.GetString("Scheme", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Scientific() As String
            Get
                Return ResourceManager.GetString("Scientific", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Search() As String
            Get
                Return ResourceManager.GetString("Search", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchEllipsis() As String
            Get
                Return ResourceManager.GetString("SearchEllipsis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchOptions() As String
            Get
                Return ResourceManager.GetString("SearchOptions", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchParameters() As String
            Get
                Return ResourceManager.GetString("SearchParameters", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchParametersAllowYouToApplyDeepFiltersToAPIServiceQueriesDirectlyFromTheRequestURL() As String
            Get
                Return ResourceManager.GetString("SearchParametersAllowYouToApplyDeepFiltersToAPIServiceQueriesDirectlyFromTheRequest" & _
                        "URL", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Secondary() As String
            Get
                Return ResourceManager.GetString("Secondary", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecondaryLanguagesColon() As String
            Get
                Return ResourceManager.GetString("SecondaryLanguagesColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecondaryYAxis() As String
            Get
                Return ResourceManager.GetString("SecondaryYAxis", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecretKeyColon() As String
            Get
                Return ResourceManager.GetString("SecretKeyColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Section() As String
            Get
                Return ResourceManager.GetString("Section", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Security() As String
            Get
                Return ResourceManager.GetString("Security", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecurityRestrictionColon() As String
            Get
                Return ResourceManager.GetString("SecurityRestrictionColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeeObjectThatUseThisParameter() As String
            Get
                Return ResourceManager.GetString("SeeObjectThatUseThisParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectableFilter() As String
            Get
                Return ResourceManager.GetString("SelectableFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectACatalogWithWhichToBuildYourReport() As String
            Get
                Return ResourceManager.GetString("SelectACatalogWithWhichToBuildYourReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectADimension() As String
            Get
                Return ResourceManager.GetString("SelectADimension", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectADirectory() As String
            Get
                Return ResourceManager.GetString("SelectADirectory", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectAnItemFromCatalog() As String
            Get
                Return ResourceManager.GetString("SelectAnItemFromCatalog", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectAnObject() As String
            Get
                Return ResourceManager.GetString("SelectAnObject", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectBusinessElementsTahtWillBeAllowedToChoosesWhenAskingTheParameter() As String
            Get
                Return ResourceManager.GetString("SelectBusinessElementsTahtWillBeAllowedToChoosesWhenAskingTheParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectCatalog() As String
            Get
                Return ResourceManager.GetString("SelectCatalog", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectedValueInParameterCausesRecursionSelectAnotherValue() As String
            Get
                Return ResourceManager.GetString("SelectedValueInParameterCausesRecursionSelectAnotherValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectedValues() As String
            Get
                Return ResourceManager.GetString("SelectedValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectedValuesUsesThisParameterSelectAnotherValueToAvoidRecursion() As String
            Get
                Return ResourceManager.GetString("SelectedValuesUsesThisParameterSelectAnotherValueToAvoidRecursion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectEnvironment() As String
            Get
                Return ResourceManager.GetString("SelectEnvironment", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectField() As String
            Get
                Return ResourceManager.GetString("SelectField", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectGratherThanOrEqualToParameterInThisQuery() As String
            Get
                Return ResourceManager.GetString("SelectGratherThanOrEqualToParameterInThisQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectGreaterThanOrEqualTo() As String
            Get
                Return ResourceManager.GetString("SelectGreaterThanOrEqualTo", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectLabels() As String
            Get
                Return ResourceManager.GetString("SelectLabels", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectLessThanOrEqualTo() As String
            Get
                Return ResourceManager.GetString("SelectLessThanOrEqualTo", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectLessThanOrEqualToParameterInThisQuery() As String
            Get
                Return ResourceManager.GetString("SelectLessThanOrEqualToParameterInThisQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectLocalFile() As String
            Get
                Return ResourceManager.GetString("SelectLocalFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectLocalFolder() As String
            Get
                Return ResourceManager.GetString("SelectLocalFolder", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectLocation() As String
            Get
                Return ResourceManager.GetString("SelectLocation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectParameterInThisQuery() As String
            Get
                Return ResourceManager.GetString("SelectParameterInThisQuery", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectParameterInThisReport() As String
            Get
                Return ResourceManager.GetString("SelectParameterInThisReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectParameterInThisSheet() As String
            Get
                Return ResourceManager.GetString("SelectParameterInThisSheet", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectServerFile() As String
            Get
                Return ResourceManager.GetString("SelectServerFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectServerFolder() As String
            Get
                Return ResourceManager.GetString("SelectServerFolder", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectSeveral() As String
            Get
                Return ResourceManager.GetString("SelectSeveral", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheActionTypeYouWantCreate() As String
            Get
                Return ResourceManager.GetString("SelectTheActionTypeYouWantCreate", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheCatalogLanguage() As String
            Get
                Return ResourceManager.GetString("SelectTheCatalogLanguage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheColumnsToDelete() As String
            Get
                Return ResourceManager.GetString("SelectTheColumnsToDelete", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheFactTableOfTheNewSnowflake() As String
            Get
                Return ResourceManager.GetString("SelectTheFactTableOfTheNewSnowflake", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheFileFromWhichWantImportTheReport() As String
            Get
                Return ResourceManager.GetString("SelectTheFileFromWhichWantImportTheReport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheImageFile() As String
            Get
                Return ResourceManager.GetString("SelectTheImageFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheIndexesToDelete() As String
            Get
                Return ResourceManager.GetString("SelectTheIndexesToDelete", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheJob() As String
            Get
                Return ResourceManager.GetString("SelectTheJob", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheKeysToDelete() As String
            Get
                Return ResourceManager.GetString("SelectTheKeysToDelete", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheProceduresToDelete() As String
            Get
                Return ResourceManager.GetString("SelectTheProceduresToDelete", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheProjectDirectory() As String
            Get
                Return ResourceManager.GetString("SelectTheProjectDirectory", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheReportToImport() As String
            Get
                Return ResourceManager.GetString("SelectTheReportToImport", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheSecurityTable() As String
            Get
                Return ResourceManager.GetString("SelectTheSecurityTable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheTablesToDelete() As String
            Get
                Return ResourceManager.GetString("SelectTheTablesToDelete", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheType() As String
            Get
                Return ResourceManager.GetString("SelectTheType", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheValuesToFilterBy() As String
            Get
                Return ResourceManager.GetString("SelectTheValuesToFilterBy", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheVersionToInstall() As String
            Get
                Return ResourceManager.GetString("SelectTheVersionToInstall", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectValues() As String
            Get
                Return ResourceManager.GetString("SelectValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SemiCircular() As String
            Get
                Return ResourceManager.GetString("SemiCircular", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Send() As String
            Get
                Return ResourceManager.GetString("Send", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendByEmail() As String
            Get
                Return ResourceManager.GetString("SendByEmail", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendEmailParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("SendEmailParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SenderNameColon() As String
            Get
                Return ResourceManager.GetString("SenderNameColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendMail() As String
            Get
                Return ResourceManager.GetString("SendMail", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendMailToParameter() As String
            Get
                Return ResourceManager.GetString("SendMailToParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendsAUserMessageToTheThread() As String
            Get
                Return ResourceManager.GetString("SendsAUserMessageToTheThread", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SentEmailToParameterWithSubjectParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("SentEmailToParameterWithSubjectParameterBetweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SequentialExecutionParenthesesParameterActions() As String
            Get
                Return ResourceManager.GetString("SequentialExecutionParenthesesParameterActions", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SerieType() As String
            Get
                Return ResourceManager.GetString("SerieType", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SerieTypeParameterBetweenQuoutesNotImplemented() As String
            Get
                Return ResourceManager.GetString("SerieTypeParameterBetweenQuoutesNotImplemented", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Server() As String
            Get
                Return ResourceManager.GetString("Server", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerBackupParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("ServerBackupParameterBetweenParentheses", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerCollation() As String
            Get
                Return ResourceManager.GetString("ServerCollation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerColon() As String
            Get
                Return ResourceManager.GetString("ServerColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerExplorer() As String
            Get
                Return ResourceManager.GetString("ServerExplorer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerFolderParenthesesIisApplicationColon() As String
            Get
                Return ResourceManager.GetString("ServerFolderParenthesesIisApplicationColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerInformation() As String
            Get
                Return ResourceManager.GetString("ServerInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerName() As String
            Get
                Return ResourceManager.GetString("ServerName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerNameColon() As String
            Get
                Return ResourceManager.GetString("ServerNameColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerProperties() As String
            Get
                Return ResourceManager.GetString("ServerProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerUrlColon() As String
            Get
                Return ResourceManager.GetString("ServerUrlColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServerUrlNotSpecified() As String
            Get
                Return ResourceManager.GetString("ServerUrlNotSpecified", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServiceLocation() As String
            Get
                Return ResourceManager.GetString("ServiceLocation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionClosed() As String
            Get
                Return ResourceManager.GetString("SessionClosed", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionDeclarations() As String
            Get
                Return ResourceManager.GetString("SessionDeclarations", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionInformation() As String
            Get
                Return ResourceManager.GetString("SessionInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetAsKeyField() As String
            Get
                Return ResourceManager.GetString("SetAsKeyField", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetAsPriorityPath() As String
            Get
                Return ResourceManager.GetString("SetAsPriorityPath", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetParameter() As String
            Get
                Return ResourceManager.GetString("SetParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetUpAMailServerToSendAttachments() As String
            Get
                Return ResourceManager.GetString("SetUpAMailServerToSendAttachments", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetVersionParameterParenthesesParameterProjects() As String
            Get
                Return ResourceManager.GetString("SetVersionParameterParenthesesParameterProjects", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetVersionVersionUpperCasseBetweenSquareBracketsParenthesesParameterProjects() As String
            Get
                Return ResourceManager.GetString("SetVersionVersionUpperCasseBetweenSquareBracketsParenthesesParameterProjects", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeveralGistsWereFoundWithThisFile() As String
            Get
                Return ResourceManager.GetString("SeveralGistsWereFoundWithThisFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShadeNullTextValues() As String
            Get
                Return ResourceManager.GetString("ShadeNullTextValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SheetNotFoundColonParameter() As String
            Get
                Return ResourceManager.GetString("SheetNotFoundColonParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SheetParameter() As String
            Get
                Return ResourceManager.GetString("SheetParameter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SheetProperties() As String
            Get
                Return ResourceManager.GetString("SheetProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShortNameColon() As String
            Get
                Return ResourceManager.GetString("ShortNameColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShouldOnlyBeCalledFromBareRepositories() As String
            Get
                Return ResourceManager.GetString("ShouldOnlyBeCalledFromBareRepositories", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Show() As String
            Get
                Return ResourceManager.GetString("Show", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowAll() As String
            Get
                Return ResourceManager.GetString("ShowAll", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowAllRecordsEvenThoseWithoutData() As String
            Get
                Return ResourceManager.GetString("ShowAllRecordsEvenThoseWithoutData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowAllRows() As String
            Get
                Return ResourceManager.GetString("ShowAllRows", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowCatalogDocumentation() As String
            Get
                Return ResourceManager.GetString("ShowCatalogDocumentation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowColumnHeaders() As String
            Get
                Return ResourceManager.GetString("ShowColumnHeaders", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowColumnSelector() As String
            Get
                Return ResourceManager.GetString("ShowColumnSelector", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowColumnsOdbcInformation() As String
            Get
                Return ResourceManager.GetString("ShowColumnsOdbcInformation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowColumnSubtotals() As String
            Get
                Return ResourceManager.GetString("ShowColumnSubtotals", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowColumnTotals() As String
            Get
                Return ResourceManager.GetString("ShowColumnTotals", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowContent() As String
            Get
                Return ResourceManager.GetString("ShowContent", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowCoordinates() As String
            Get
                Return ResourceManager.GetString("ShowCoordinates", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowData() As String
            Get
                Return ResourceManager.GetString("ShowData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDataModel() As String
            Get
                Return ResourceManager.GetString("ShowDataModel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDdlFunctionalityParenthesesCreateModifyDatabaseStructure() As String
            Get
                Return ResourceManager.GetString("ShowDdlFunctionalityParenthesesCreateModifyDatabaseStructure", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDedicationList() As String
            Get
                Return ResourceManager.GetString("ShowDedicationList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDetailedError() As String
            Get
                Return ResourceManager.GetString("ShowDetailedError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDetails() As String
            Get
                Return ResourceManager.GetString("ShowDetails", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDiagram() As String
            Get
                Return ResourceManager.GetString("ShowDiagram", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDocumentation() As String
            Get
                Return ResourceManager.GetString("ShowDocumentation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowDocumentProperties() As String
            Get
                Return ResourceManager.GetString("ShowDocumentProperties", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowElements() As String
            Get
                Return ResourceManager.GetString("ShowElements", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowError() As String
            Get
                Return ResourceManager.GetString("ShowError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowExecutingAction() As String
            Get
                Return ResourceManager.GetString("ShowExecutingAction", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowExperimentalFeaturesParenthesesBeta() As String
            Get
                Return ResourceManager.GetString("ShowExperimentalFeaturesParenthesesBeta", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowFilters() As String
            Get
                Return ResourceManager.GetString("ShowFilters", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowFiltersAsButtons() As String
            Get
                Return ResourceManager.GetString("ShowFiltersAsButtons", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowFlatHierarchy() As String
            Get
                Return ResourceManager.GetString("ShowFlatHierarchy", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowGanttDiagram() As String
            Get
                Return ResourceManager.GetString("ShowGanttDiagram", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowGeneratedCode() As String
            Get
                Return ResourceManager.GetString("ShowGeneratedCode", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowGridLines() As String
            Get
                Return ResourceManager.GetString("ShowGridLines", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowGrouping() As String
            Get
                Return ResourceManager.GetString("ShowGrouping", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowGroups() As String
            Get
                Return ResourceManager.GetString("ShowGroups", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowHorizontalLines() As String
            Get
                Return ResourceManager.GetString("ShowHorizontalLines", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowHtml() As String
            Get
                Return ResourceManager.GetString("ShowHtml", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowHyperlinkShowBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("ShowHyperlinkShowBetweenQuotes", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowingMainWindow() As String
            Get
                Return ResourceManager.GetString("ShowingMainWindow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowingPartialResults() As String
            Get
                Return ResourceManager.GetString("ShowingPartialResults", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowIssuesList() As String
            Get
                Return ResourceManager.GetString("ShowIssuesList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLabels() As String
            Get
                Return ResourceManager.GetString("ShowLabels", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLastEventLog() As String
            Get
                Return ResourceManager.GetString("ShowLastEventLog", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLegend() As String
            Get
                Return ResourceManager.GetString("ShowLegend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLoadsButton() As String
            Get
                Return ResourceManager.GetString("ShowLoadsButton", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLoadsHistory() As String
            Get
                Return ResourceManager.GetString("ShowLoadsHistory", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLog() As String
            Get
                Return ResourceManager.GetString("ShowLog", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowLogsList() As String
            Get
                Return ResourceManager.GetString("ShowLogsList", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowNavigation() As String
            Get
                Return ResourceManager.GetString("ShowNavigation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowNavigationControls() As String
            Get
                Return ResourceManager.GetString("ShowNavigationControls", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowParameterRows() As String
            Get
                Return ResourceManager.GetString("ShowParameterRows", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
