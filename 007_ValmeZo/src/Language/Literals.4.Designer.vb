Option Strict On
Option Explicit On

Imports System

Namespace Language

    Partial Public Class Literals

        Public Shared ReadOnly Property LoadedSplashParenthesesAfterParameterMs() As String
            Get
                Return ResourceManager.GetString("LoadedSplashParenthesesAfterParameterMs", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Loading() As String
            Get
                Return ResourceManager.GetString("Loading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadJsonFile() As String
            Get
                Return ResourceManager.GetString("LoadJsonFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadOfTableParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("LoadOfTableParameterBetweenQuotes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Loads() As String
            Get
                Return ResourceManager.GetString("Loads", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadsHistory() As String
            Get
                Return ResourceManager.GetString("LoadsHistory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadsLog() As String
            Get
                Return ResourceManager.GetString("LoadsLog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadsLogQuery() As String
            Get
                Return ResourceManager.GetString("LoadsLogQuery", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadStrategyColon() As String
            Get
                Return ResourceManager.GetString("LoadStrategyColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalAuthenticationColon() As String
            Get
                Return ResourceManager.GetString("LocalAuthenticationColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalCatalog() As String
            Get
                Return ResourceManager.GetString("LocalCatalog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalCatalogs() As String
            Get
                Return ResourceManager.GetString("LocalCatalogs", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalDocuments() As String
            Get
                Return ResourceManager.GetString("LocalDocuments", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocateInCatalog() As String
            Get
                Return ResourceManager.GetString("LocateInCatalog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocateTableInDiagram() As String
            Get
                Return ResourceManager.GetString("LocateTableInDiagram", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Location() As String
            Get
                Return ResourceManager.GetString("Location", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationColon() As String
            Get
                Return ResourceManager.GetString("LocationColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockQueryParenthesesPreventsAddingRemovingColumnsAndFilters() As String
            Get
                Return ResourceManager.GetString("LockQueryParenthesesPreventsAddingRemovingColumnsAndFilters", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Log() As String
            Get
                Return ResourceManager.GetString("Log", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogDatabaseColon() As String
            Get
                Return ResourceManager.GetString("LogDatabaseColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogFullTrace() As String
            Get
                Return ResourceManager.GetString("LogFullTrace", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginSustantive() As String
            Get
                Return ResourceManager.GetString("LoginSustantive", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogInVerb() As String
            Get
                Return ResourceManager.GetString("LogInVerb", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Logs() As String
            Get
                Return ResourceManager.GetString("Logs", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogSavedInColon() As String
            Get
                Return ResourceManager.GetString("LogSavedInColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogSavedOnParameter() As String
            Get
                Return ResourceManager.GetString("LogSavedOnParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogsTable() As String
            Get
                Return ResourceManager.GetString("LogsTable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LookForUpdates() As String
            Get
                Return ResourceManager.GetString("LookForUpdates", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MachineConfigurationFolder() As String
            Get
                Return ResourceManager.GetString("MachineConfigurationFolder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MagicLight() As String
            Get
                Return ResourceManager.GetString("MagicLight", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageAuthorizations() As String
            Get
                Return ResourceManager.GetString("ManageAuthorizations", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageBundled() As String
            Get
                Return ResourceManager.GetString("ManageBundled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageFilters() As String
            Get
                Return ResourceManager.GetString("ManageFilters", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageFolderAuthorizations() As String
            Get
                Return ResourceManager.GetString("ManageFolderAuthorizations", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagementPort() As String
            Get
                Return ResourceManager.GetString("ManagementPort", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageNavigation() As String
            Get
                Return ResourceManager.GetString("ManageNavigation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageReports() As String
            Get
                Return ResourceManager.GetString("ManageReports", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageServers() As String
            Get
                Return ResourceManager.GetString("ManageServers", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageSources() As String
            Get
                Return ResourceManager.GetString("ManageSources", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageUsers() As String
            Get
                Return ResourceManager.GetString("ManageUsers", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagingAuthorizationsForTheDirectoryColon() As String
            Get
                Return ResourceManager.GetString("ManagingAuthorizationsForTheDirectoryColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MandatorySelectionParenthesesPreventsDependantPanelsFromBeingExecutedUnlessThereIsAnyFieldSelected() As String
            Get
                Return ResourceManager.GetString("MandatorySelectionParenthesesPreventsDependantPanelsFromBeingExecutedUnlessThereIsAnyFieldS" & _
                        "elected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManualEntry() As String
            Get
                Return ResourceManager.GetString("ManualEntry", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Map() As String
            Get
                Return ResourceManager.GetString("Map", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MapAttributeColon() As String
            Get
                Return ResourceManager.GetString("MapAttributeColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MapsRequireOneGeographicDimension() As String
            Get
                Return ResourceManager.GetString("MapsRequireOneGeographicDimension", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MapUpperCase() As String
            Get
                Return ResourceManager.GetString("MapUpperCase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Margin() As String
            Get
                Return ResourceManager.GetString("Margin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Margins() As String
            Get
                Return ResourceManager.GetString("Margins", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Materialized() As String
            Get
                Return ResourceManager.GetString("Materialized", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Maximize() As String
            Get
                Return ResourceManager.GetString("Maximize", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Maximum() As String
            Get
                Return ResourceManager.GetString("Maximum", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberOfRecords() As String
            Get
                Return ResourceManager.GetString("MaximumNumberOfRecords", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumNumberOfRecordsReachedParenthesesParameterRecords() As String
            Get
                Return ResourceManager.GetString("MaximumNumberOfRecordsReachedParenthesesParameterRecords", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumParameterRows() As String
            Get
                Return ResourceManager.GetString("MaximumParameterRows", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaximumValueColon() As String
            Get
                Return ResourceManager.GetString("MaximumValueColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MembershipTable() As String
            Get
                Return ResourceManager.GetString("MembershipTable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MemoryInUse() As String
            Get
                Return ResourceManager.GetString("MemoryInUse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Menu() As String
            Get
                Return ResourceManager.GetString("Menu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeCells() As String
            Get
                Return ResourceManager.GetString("MergeCells", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Message() As String
            Get
                Return ResourceManager.GetString("Message", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MessageOutputNotSet() As String
            Get
                Return ResourceManager.GetString("MessageOutputNotSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Messages() As String
            Get
                Return ResourceManager.GetString("Messages", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MethodNotFound() As String
            Get
                Return ResourceManager.GetString("MethodNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MicrosoftTSsqlDocumentation() As String
            Get
                Return ResourceManager.GetString("MicrosoftTSsqlDocumentation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Minimize() As String
            Get
                Return ResourceManager.GetString("Minimize", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Minimum() As String
            Get
                Return ResourceManager.GetString("Minimum", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinimumValueColon() As String
            Get
                Return ResourceManager.GetString("MinimumValueColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinimumVersionSupportedColon() As String
            Get
                Return ResourceManager.GetString("MinimumVersionSupportedColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinutesLowerCase() As String
            Get
                Return ResourceManager.GetString("MinutesLowerCase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Modify() As String
            Get
                Return ResourceManager.GetString("Modify", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Month() As String
            Get
                Return ResourceManager.GetString("Month", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MonthFieldColon() As String
            Get
                Return ResourceManager.GetString("MonthFieldColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MonthOfParameter() As String
            Get
                Return ResourceManager.GetString("MonthOfParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MultipleMethodsWithSameAttributeExceptionMessage() As String
            Get
                Return ResourceManager.GetString("MultipleMethodsWithSameAttributeExceptionMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MultipleSelection() As String
            Get
                Return ResourceManager.GetString("MultipleSelection", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Multivalue() As String
            Get
                Return ResourceManager.GetString("Multivalue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NameColon() As String
            Get
                Return ResourceManager.GetString("NameColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NameOfTheSubstitution() As String
            Get
                Return ResourceManager.GetString("NameOfTheSubstitution", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateBackwards() As String
            Get
                Return ResourceManager.GetString("NavigateBackwards", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateForward() As String
            Get
                Return ResourceManager.GetString("NavigateForward", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Navigation() As String
            Get
                Return ResourceManager.GetString("Navigation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigationAllowsYouToEasilyChangeTheDimensionsOrIndicatorsOfAQueryByCreatingPredefinedNavigationsButtonsAppearAboveTheDataThatAllowYouToChangeTheViewWithASingleClick() As String
            Get
                Return ResourceManager.GetString("NavigationAllowsYouToEasilyChangeTheDimensionsOrIndicatorsOfAQueryByCreatingPredefinedNavig" & _
                        "ationsButtonsAppearAboveTheDataThatAllowYouToChangeTheViewWithASi" & _
                        "ngleClick", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigationHierarchies() As String
            Get
                Return ResourceManager.GetString("NavigationHierarchies", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigationHierarchy() As String
            Get
                Return ResourceManager.GetString("NavigationHierarchy", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NestedDonuts() As String
            Get
                Return ResourceManager.GetString("NestedDonuts", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkConfiguration() As String
            Get
                Return ResourceManager.GetString("NetworkConfiguration", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkCredential() As String
            Get
                Return ResourceManager.GetString("NetworkCredential", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkCredentials() As String
            Get
                Return ResourceManager.GetString("NetworkCredentials", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewAction() As String
            Get
                Return ResourceManager.GetString("NewAction", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewAlias() As String
            Get
                Return ResourceManager.GetString("NewAlias", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewApplication() As String
            Get
                Return ResourceManager.GetString("NewApplication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewBinding() As String
            Get
                Return ResourceManager.GetString("NewBinding", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewBranch() As String
            Get
                Return ResourceManager.GetString("NewBranch", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewBusinessItem() As String
            Get
                Return ResourceManager.GetString("NewBusinessItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCalculatedColumn() As String
            Get
                Return ResourceManager.GetString("NewCalculatedColumn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCalculatedField() As String
            Get
                Return ResourceManager.GetString("NewCalculatedField", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCalculatedItem() As String
            Get
                Return ResourceManager.GetString("NewCalculatedItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCatalog() As String
            Get
                Return ResourceManager.GetString("NewCatalog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCategory() As String
            Get
                Return ResourceManager.GetString("NewCategory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewConnection() As String
            Get
                Return ResourceManager.GetString("NewConnection", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewConversation() As String
            Get
                Return ResourceManager.GetString("NewConversation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCustomAction() As String
            Get
                Return ResourceManager.GetString("NewCustomAction", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCustomView() As String
            Get
                Return ResourceManager.GetString("NewCustomView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewDatabase() As String
            Get
                Return ResourceManager.GetString("NewDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewDocument() As String
            Get
                Return ResourceManager.GetString("NewDocument", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewEndpoint() As String
            Get
                Return ResourceManager.GetString("NewEndpoint", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewEtlProject() As String
            Get
                Return ResourceManager.GetString("NewEtlProject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewExportJob() As String
            Get
                Return ResourceManager.GetString("NewExportJob", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewExtendedProperty() As String
            Get
                Return ResourceManager.GetString("NewExtendedProperty", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewField() As String
            Get
                Return ResourceManager.GetString("NewField", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewFile() As String
            Get
                Return ResourceManager.GetString("NewFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewFilter() As String
            Get
                Return ResourceManager.GetString("NewFilter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewFolder() As String
            Get
                Return ResourceManager.GetString("NewFolder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewFoldersView() As String
            Get
                Return ResourceManager.GetString("NewFoldersView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewFunction() As String
            Get
                Return ResourceManager.GetString("NewFunction", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewGroup() As String
            Get
                Return ResourceManager.GetString("NewGroup", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewImportationJobBulkBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("NewImportationJobBulkBetweenParentheses", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewItem() As String
            Get
                Return ResourceManager.GetString("NewItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewJob() As String
            Get
                Return ResourceManager.GetString("NewJob", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewMarkdownMail() As String
            Get
                Return ResourceManager.GetString("NewMarkdownMail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewNavigationByDimensions() As String
            Get
                Return ResourceManager.GetString("NewNavigationByDimensions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewNavigationByIndicators() As String
            Get
                Return ResourceManager.GetString("NewNavigationByIndicators", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewNavigationParenthesesFromCurrentDimensions() As String
            Get
                Return ResourceManager.GetString("NewNavigationParenthesesFromCurrentDimensions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewNavigationParenthesesFromCurrentIndicators() As String
            Get
                Return ResourceManager.GetString("NewNavigationParenthesesFromCurrentIndicators", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewParameter() As String
            Get
                Return ResourceManager.GetString("NewParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewProcedure() As String
            Get
                Return ResourceManager.GetString("NewProcedure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewProcess() As String
            Get
                Return ResourceManager.GetString("NewProcess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewProject() As String
            Get
                Return ResourceManager.GetString("NewProject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewQuery() As String
            Get
                Return ResourceManager.GetString("NewQuery", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewReport() As String
            Get
                Return ResourceManager.GetString("NewReport", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewRepository() As String
            Get
                Return ResourceManager.GetString("NewRepository", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSheet() As String
            Get
                Return ResourceManager.GetString("NewSheet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSnowflake() As String
            Get
                Return ResourceManager.GetString("NewSnowflake", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSnowflakeView() As String
            Get
                Return ResourceManager.GetString("NewSnowflakeView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSqlFile() As String
            Get
                Return ResourceManager.GetString("NewSqlFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSubquery() As String
            Get
                Return ResourceManager.GetString("NewSubquery", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewTable() As String
            Get
                Return ResourceManager.GetString("NewTable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewTableLoad() As String
            Get
                Return ResourceManager.GetString("NewTableLoad", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewTextFile() As String
            Get
                Return ResourceManager.GetString("NewTextFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewUser() As String
            Get
                Return ResourceManager.GetString("NewUser", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewView() As String
            Get
                Return ResourceManager.GetString("NewView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoActionHasBeenImplementedForNodeOfTypeParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("NoActionHasBeenImplementedForNodeOfTypeParameterBetweenQuotes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoBindingFoundOnParameter() As String
            Get
                Return ResourceManager.GetString("NoBindingFoundOnParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCatalogFoundOnTheSpecifiedRoute() As String
            Get
                Return ResourceManager.GetString("NoCatalogFoundOnTheSpecifiedRoute", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCatalogOrReportWithGuidParameterBetweenQuotesHasBeenFound() As String
            Get
                Return ResourceManager.GetString("NoCatalogOrReportWithGuidParameterBetweenQuotesHasBeenFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoChangesDetected() As String
            Get
                Return ResourceManager.GetString("NoChangesDetected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDefaultConnectionHasBeenSelected() As String
            Get
                Return ResourceManager.GetString("NoDefaultConnectionHasBeenSelected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoObjectInCatalogUsesTheParameterParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("NoObjectInCatalogUsesTheParameterParameterBetweenQuotes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoProjectExistsInTheSelectedPathAskCreateItNow() As String
            Get
                Return ResourceManager.GetString("NoProjectExistsInTheSelectedPathAskCreateItNow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Norse() As String
            Get
                Return ResourceManager.GetString("Norse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRulesFoundForThisUser() As String
            Get
                Return ResourceManager.GetString("NoRulesFoundForThisUser", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoServersHaveBeenRegistered() As String
            Get
                Return ResourceManager.GetString("NoServersHaveBeenRegistered", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStrategiesFilesHaveBeenConfiguredInThisProject() As String
            Get
                Return ResourceManager.GetString("NoStrategiesFilesHaveBeenConfiguredInThisProject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTableNamedParameterBetweenQuotesHasBeenFoundInTheDatabase() As String
            Get
                Return ResourceManager.GetString("NoTableNamedParameterBetweenQuotesHasBeenFoundInTheDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAGitRepositoryColonParameter() As String
            Get
                Return ResourceManager.GetString("NotAGitRepositoryColonParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllowedValueInParameter() As String
            Get
                Return ResourceManager.GetString("NotAllowedValueInParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAllUserTablesAreConfigured() As String
            Get
                Return ResourceManager.GetString("NotAllUserTablesAreConfigured", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotANugetPackageParameterBetweenParentheses() As String
            Get
                Return ResourceManager.GetString("NotANugetPackageParameterBetweenParentheses", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotContains() As String
            Get
                Return ResourceManager.GetString("NotContains", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotCreated() As String
            Get
                Return ResourceManager.GetString("NotCreated", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotDetected() As String
            Get
                Return ResourceManager.GetString("NotDetected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotDownloadedRepositoriesColon() As String
            Get
                Return ResourceManager.GetString("NotDownloadedRepositoriesColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotEndsWith() As String
            Get
                Return ResourceManager.GetString("NotEndsWith", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotExistsColonParameter() As String
            Get
                Return ResourceManager.GetString("NotExistsColonParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotImplementedFormat() As String
            Get
                Return ResourceManager.GetString("NotImplementedFormat", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotImplementedPanelType() As String
            Get
                Return ResourceManager.GetString("NotImplementedPanelType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotLikePattern() As String
            Get
                Return ResourceManager.GetString("NotLikePattern", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotNulls() As String
            Get
                Return ResourceManager.GetString("NotNulls", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotStartsWith() As String
            Get
                Return ResourceManager.GetString("NotStartsWith", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUserOrGroupHasBeenSelected() As String
            Get
                Return ResourceManager.GetString("NoUserOrGroupHasBeenSelected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NugetPackageColonParameter() As String
            Get
                Return ResourceManager.GetString("NugetPackageColonParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NugetSpecDoesNotHaveTheExpectedFormat() As String
            Get
                Return ResourceManager.GetString("NugetSpecDoesNotHaveTheExpectedFormat", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NullRenreVoCodeToExecuteExceptionMessage() As String
            Get
                Return ResourceManager.GetString("NullRenreVoCodeToExecuteExceptionMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NullQueryParameterExceptionMessage() As String
            Get
                Return ResourceManager.GetString("NullQueryParameterExceptionMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Nulls() As String
            Get
                Return ResourceManager.GetString("Nulls", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NullValueLowerCase() As String
            Get
                Return ResourceManager.GetString("NullValueLowerCase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Number() As String
            Get
                Return ResourceManager.GetString("Number", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfBusinessItems() As String
            Get
                Return ResourceManager.GetString("NumberOfBusinessItems", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfColorsColon() As String
            Get
                Return ResourceManager.GetString("NumberOfColorsColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfParameter() As String
            Get
                Return ResourceManager.GetString("NumberOfParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfRecordsColon() As String
            Get
                Return ResourceManager.GetString("NumberOfRecordsColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfScalesColon() As String
            Get
                Return ResourceManager.GetString("NumberOfScalesColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Numerical() As String
            Get
                Return ResourceManager.GetString("Numerical", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OauthConfiguration() As String
            Get
                Return ResourceManager.GetString("OauthConfiguration", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObjectForTheListOfValues() As String
            Get
                Return ResourceManager.GetString("ObjectForTheListOfValues", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Objects() As String
            Get
                Return ResourceManager.GetString("Objects", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObjectsUsingParameter() As String
            Get
                Return ResourceManager.GetString("ObjectsUsingParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Obsolete() As String
            Get
                Return ResourceManager.GetString("Obsolete", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObtainedParameterIssues() As String
            Get
                Return ResourceManager.GetString("ObtainedParameterIssues", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObtainingMetadataOfTheTableParameterInDatabase() As String
            Get
                Return ResourceManager.GetString("ObtainingMetadataOfTheTableParameterInDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObtainingSchemaFromParameter() As String
            Get
                Return ResourceManager.GetString("ObtainingSchemaFromParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObtainingTheSchemaOfTheModelParameterElipsis() As String
            Get
                Return ResourceManager.GetString("ObtainingTheSchemaOfTheModelParameterElipsis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OderColumnsColon() As String
            Get
                Return ResourceManager.GetString("OderColumnsColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OldBackupDeletedColonParameter() As String
            Get
                Return ResourceManager.GetString("OldBackupDeletedColonParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnSydadexBusinessIntelligencePageWillFindInformationAboutTheCompanyAndOurProducts() As String
            Get
                Return ResourceManager.GetString("OnSydadexBusinessIntelligencePageWillFindInformationAboutTheCompanyAndOurProducts", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneColumn() As String
            Get
                Return ResourceManager.GetString("OneColumn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneRow() As String
            Get
                Return ResourceManager.GetString("OneRow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyASingleRecordCanBeDeletedOrUpdated() As String
            Get
                Return ResourceManager.GetString("OnlyASingleRecordCanBeDeletedOrUpdated", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyDeclarationsAreAllowed() As String
            Get
                Return ResourceManager.GetString("OnlyDeclarationsAreAllowed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyMe() As String
            Get
                Return ResourceManager.GetString("OnlyMe", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyPaginaViewItemAndPaginaViewGroupItemAreAllowed() As String
            Get
                Return ResourceManager.GetString("OnlyPaginaViewItemAndPaginaViewGroupItemAreAllowed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyTable() As String
            Get
                Return ResourceManager.GetString("OnlyTable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyTheLast() As String
            Get
                Return ResourceManager.GetString("OnlyTheLast", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Open() As String
            Get
                Return ResourceManager.GetString("Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenAllSubfolder() As String
            Get
                Return ResourceManager.GetString("OpenAllSubfolder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenAsHtml() As String
            Get
                Return ResourceManager.GetString("OpenAsHtml", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenAsMarkdown() As String
            Get
                Return ResourceManager.GetString("OpenAsMarkdown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenBrowser() As String
            Get
                Return ResourceManager.GetString("OpenBrowser", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenNorteren() As String
            Get
                Return ResourceManager.GetString("OpenNorteren", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenCatalog() As String
            Get
                Return ResourceManager.GetString("OpenCatalog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenDatabase() As String
            Get
                Return ResourceManager.GetString("OpenDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenedIssues() As String
            Get
                Return ResourceManager.GetString("OpenedIssues", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenElipsis() As String
            Get
                Return ResourceManager.GetString("OpenElipsis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenFemalePlural() As String
            Get
                Return ResourceManager.GetString("OpenFemalePlural", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenFile() As String
            Get
                Return ResourceManager.GetString("OpenFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenFileLocation() As String
            Get
                Return ResourceManager.GetString("OpenFileLocation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenFromCloud() As String
            Get
                Return ResourceManager.GetString("OpenFromCloud", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenImputationPageUponAcceptance() As String
            Get
                Return ResourceManager.GetString("OpenImputationPageUponAcceptance", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenInDefaultApplication() As String
            Get
                Return ResourceManager.GetString("OpenInDefaultApplication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenInTextEditor() As String
            Get
                Return ResourceManager.GetString("OpenInTextEditor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenInWindow() As String
            Get
                Return ResourceManager.GetString("OpenInWindow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenIssues() As String
            Get
                Return ResourceManager.GetString("OpenIssues", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenLocation() As String
            Get
                Return ResourceManager.GetString("OpenLocation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenProject() As String
            Get
                Return ResourceManager.GetString("OpenProject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenRemoteLocation() As String
            Get
                Return ResourceManager.GetString("OpenRemoteLocation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenReport() As String
            Get
                Return ResourceManager.GetString("OpenReport", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
