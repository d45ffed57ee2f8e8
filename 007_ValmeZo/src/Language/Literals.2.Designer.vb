Option Strict On
Option Explicit On

Namespace Language
''' <summary>
'''  Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
''' </summary>
Partial Public Class Literals

    Public Shared ReadOnly Property DefaultColumnFilterTypeColon() As String
        Get
            Return ResourceManager.GetString("DefaultColumnFilterTypeColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultConnection() As String
        Get
            Return ResourceManager.GetString("DefaultConnection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultConnectionForLoadsColon() As String
        Get
            Return ResourceManager.GetString("DefaultConnectionForLoadsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultEndDateColon() As String
        Get
            Return ResourceManager.GetString("DefaultEndDateColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultOperator() As String
        Get
            Return ResourceManager.GetString("DefaultOperator", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultSchamaColon() As String
        Get
            Return ResourceManager.GetString("DefaultSchamaColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultSchemaForLoadsColon() As String
        Get
            Return ResourceManager.GetString("DefaultSchemaForLoadsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultTextEditor() As String
        Get
            Return ResourceManager.GetString("DefaultTextEditor", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultValue() As String
        Get
            Return ResourceManager.GetString("DefaultValue", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultValueColon() As String
        Get
            Return ResourceManager.GetString("DefaultValueColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Definition() As String
        Get
            Return ResourceManager.GetString("Definition", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Delete() As String
        Get
            Return ResourceManager.GetString("Delete", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteAllFemalePlural() As String
        Get
            Return ResourceManager.GetString("DeleteAllFemalePlural", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteAllMalePlural() As String
        Get
            Return ResourceManager.GetString("DeleteAllMalePlural", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteAMembership() As String
        Get
            Return ResourceManager.GetString("DeleteAMembership", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteAUserGroup() As String
        Get
            Return ResourceManager.GetString("DeleteAUserGroup", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteBundled() As String
        Get
            Return ResourceManager.GetString("DeleteBundled", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteBusinessElementAndReplaceItWithThisOtherInThoseReportsWhereItIsUsed() As String
        Get
            Return ResourceManager.GetString("DeleteBusinessElementAndReplaceItWithThisOtherInThoseReportsWhereItIsUsed", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteBusinessItem() As String
        Get
            Return ResourceManager.GetString("DeleteBusinessItem", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteCalculatedField() As String
        Get
            Return ResourceManager.GetString("DeleteCalculatedField", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteColumn() As String
        Get
            Return ResourceManager.GetString("DeleteColumn", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteColumns() As String
        Get
            Return ResourceManager.GetString("DeleteColumns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Deleted() As String
        Get
            Return ResourceManager.GetString("Deleted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeletedFileParameterBetweenAccents() As String
        Get
            Return ResourceManager.GetString("DeletedFileParameterBetweenAccents", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteDirectoryConfirmation() As String
        Get
            Return ResourceManager.GetString("DeleteDirectoryConfirmation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteDropBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("DeleteDropBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteFileConfirmation() As String
        Get
            Return ResourceManager.GetString("DeleteFileConfirmation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteFilter() As String
        Get
            Return ResourceManager.GetString("DeleteFilter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteForeignKeyDropBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("DeleteForeignKeyDropBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteHistory() As String
        Get
            Return ResourceManager.GetString("DeleteHistory", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteIndexDropBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("DeleteIndexDropBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteJoin() As String
        Get
            Return ResourceManager.GetString("DeleteJoin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteKey() As String
        Get
            Return ResourceManager.GetString("DeleteKey", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteLocalParameter() As String
        Get
            Return ResourceManager.GetString("DeleteLocalParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteLocalRepositories() As String
        Get
            Return ResourceManager.GetString("DeleteLocalRepositories", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteMembership() As String
        Get
            Return ResourceManager.GetString("DeleteMembership", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteParameterColumns() As String
        Get
            Return ResourceManager.GetString("DeleteParameterColumns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteParameterProcedures() As String
        Get
            Return ResourceManager.GetString("DeleteParameterProcedures", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteParameterRelationships() As String
        Get
            Return ResourceManager.GetString("DeleteParameterRelationships", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteParameterTables() As String
        Get
            Return ResourceManager.GetString("DeleteParameterTables", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteParenthesesParameterColumns() As String
        Get
            Return ResourceManager.GetString("DeleteParenthesesParameterColumns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteReport() As String
        Get
            Return ResourceManager.GetString("DeleteReport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteRow() As String
        Get
            Return ResourceManager.GetString("DeleteRow", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteRuleColonParameter() As String
        Get
            Return ResourceManager.GetString("DeleteRuleColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteSelected() As String
        Get
            Return ResourceManager.GetString("DeleteSelected", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteSelection() As String
        Get
            Return ResourceManager.GetString("DeleteSelection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteTableParameter() As String
        Get
            Return ResourceManager.GetString("DeleteTableParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeleteTableParameterParenthesesAndTheAffectedFks() As String
        Get
            Return ResourceManager.GetString("DeleteTableParameterParenthesesAndTheAffectedFks", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeletingGroupsWithUsersIsNotAllowed() As String
        Get
            Return ResourceManager.GetString("DeletingGroupsWithUsersIsNotAllowed", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeletingParameter() As String
        Get
            Return ResourceManager.GetString("DeletingParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeletionDateColon() As String
        Get
            Return ResourceManager.GetString("DeletionDateColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DemoProject() As String
        Get
            Return ResourceManager.GetString("DemoProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Denied() As String
        Get
            Return ResourceManager.GetString("Denied", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Deny() As String
        Get
            Return ResourceManager.GetString("Deny", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DependantTables() As String
        Get
            Return ResourceManager.GetString("DependantTables", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Deploy() As String
        Get
            Return ResourceManager.GetString("Deploy", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeployFlow() As String
        Get
            Return ResourceManager.GetString("DeployFlow", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeployParameter() As String
        Get
            Return ResourceManager.GetString("DeployParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeployProject() As String
        Get
            Return ResourceManager.GetString("DeployProject", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeployTableParameter() As String
        Get
            Return ResourceManager.GetString("DeployTableParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Descending() As String
        Get
            Return ResourceManager.GetString("Descending", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Description() As String
        Get
            Return ResourceManager.GetString("Description", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DescriptionColon() As String
        Get
            Return ResourceManager.GetString("DescriptionColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Design() As String
        Get
            Return ResourceManager.GetString("Design", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DesignMode() As String
        Get
            Return ResourceManager.GetString("DesignMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DestinationDirectoryColon() As String
        Get
            Return ResourceManager.GetString("DestinationDirectoryColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DestinationTableColonParameter() As String
        Get
            Return ResourceManager.GetString("DestinationTableColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DestinationTableName() As String
        Get
            Return ResourceManager.GetString("DestinationTableName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DetailColon() As String
        Get
            Return ResourceManager.GetString("DetailColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Details() As String
        Get
            Return ResourceManager.GetString("Details", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DetailTableColon() As String
        Get
            Return ResourceManager.GetString("DetailTableColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeveloperMode() As String
        Get
            Return ResourceManager.GetString("DeveloperMode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DeviceIdentifierColonParameter() As String
        Get
            Return ResourceManager.GetString("DeviceIdentifierColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Diagram() As String
        Get
            Return ResourceManager.GetString("Diagram", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Dimension() As String
        Get
            Return ResourceManager.GetString("Dimension", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DimensionColon() As String
        Get
            Return ResourceManager.GetString("DimensionColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Dimensions() As String
        Get
            Return ResourceManager.GetString("Dimensions", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DirectoryColon() As String
        Get
            Return ResourceManager.GetString("DirectoryColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DirectoryNotFoundExceptionMessage() As String
        Get
            Return ResourceManager.GetString("DirectoryNotFoundExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DirectoryNotFoundOrNotAccessibleExceptionMessage() As String
        Get
            Return ResourceManager.GetString("DirectoryNotFoundOrNotAccessibleExceptionMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DirectQueriesFromBellaLin() As String
        Get
            Return ResourceManager.GetString("DirectQueriesFromBellaLin", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Disable() As String
        Get
            Return ResourceManager.GetString("Disable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Disabled() As String
        Get
            Return ResourceManager.GetString("Disabled", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisabledUser() As String
        Get
            Return ResourceManager.GetString("DisabledUser", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisableFilter() As String
        Get
            Return ResourceManager.GetString("DisableFilter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisableParenthesesParameterColumns() As String
        Get
            Return ResourceManager.GetString("DisableParenthesesParameterColumns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DiscardChanges() As String
        Get
            Return ResourceManager.GetString("DiscardChanges", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DiskSpaceKbBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("DiskSpaceKbBetweenParentheses", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Display() As String
        Get
            Return ResourceManager.GetString("Display", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisplayAsList() As String
        Get
            Return ResourceManager.GetString("DisplayAsList", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisplayAsTree() As String
        Get
            Return ResourceManager.GetString("DisplayAsTree", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisplaysTheApplicationConfiguration() As String
        Get
            Return ResourceManager.GetString("DisplaysTheApplicationConfiguration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DisplaysThisHelp() As String
        Get
            Return ResourceManager.GetString("DisplaysThisHelp", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Distinct() As String
        Get
            Return ResourceManager.GetString("Distinct", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Distincts() As String
        Get
            Return ResourceManager.GetString("Distincts", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DivideByParameter() As String
        Get
            Return ResourceManager.GetString("DivideByParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Document() As String
        Get
            Return ResourceManager.GetString("Document", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Documentation() As String
        Get
            Return ResourceManager.GetString("Documentation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentationFilesLocationColon() As String
        Get
            Return ResourceManager.GetString("DocumentationFilesLocationColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentationNotConfiguredOnThisCatalog() As String
        Get
            Return ResourceManager.GetString("DocumentationNotConfiguredOnThisCatalog", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentationUrlBetweenParenthesesColon() As String
        Get
            Return ResourceManager.GetString("DocumentationUrlBetweenParenthesesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentLocation() As String
        Get
            Return ResourceManager.GetString("DocumentLocation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentNameColon() As String
        Get
            Return ResourceManager.GetString("DocumentNameColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentPassword() As String
        Get
            Return ResourceManager.GetString("DocumentPassword", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentProperties() As String
        Get
            Return ResourceManager.GetString("DocumentProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DocumentServerColon() As String
        Get
            Return ResourceManager.GetString("DocumentServerColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DomainColon() As String
        Get
            Return ResourceManager.GetString("DomainColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoNotFilterOnThisSheet() As String
        Get
            Return ResourceManager.GetString("DoNotFilterOnThisSheet", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoNothing() As String
        Get
            Return ResourceManager.GetString("DoNothing", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoNotUpperCase() As String
        Get
            Return ResourceManager.GetString("DoNotUpperCase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Donut() As String
        Get
            Return ResourceManager.GetString("Donut", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleClickActionColon() As String
        Get
            Return ResourceManager.GetString("DoubleClickActionColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHypensQueryExecutionHasNotStarted() As String
        Get
            Return ResourceManager.GetString("DoubleHypensQueryExecutionHasNotStarted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHyphenEndTimeColonParameter() As String
        Get
            Return ResourceManager.GetString("DoubleHyphenEndTimeColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHyphenNumberOfRecordsColonParameter() As String
        Get
            Return ResourceManager.GetString("DoubleHyphenNumberOfRecordsColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHyphenParameter() As String
        Get
            Return ResourceManager.GetString("DoubleHyphenParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHyphenSqlGenerationTimeColonParameterMs() As String
        Get
            Return ResourceManager.GetString("DoubleHyphenSqlGenerationTimeColonParameterMs", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHyphenStartTimeColonParameter() As String
        Get
            Return ResourceManager.GetString("DoubleHyphenStartTimeColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoubleHyphenTotalTimeColonParameterSeconds() As String
        Get
            Return ResourceManager.GetString("DoubleHyphenTotalTimeColonParameterSeconds", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DoUpperCase() As String
        Get
            Return ResourceManager.GetString("DoUpperCase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Down() As String
        Get
            Return ResourceManager.GetString("Down", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Download() As String
        Get
            Return ResourceManager.GetString("Download", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadCancelledByUser() As String
        Get
            Return ResourceManager.GetString("DownloadCancelledByUser", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadedParameter() As String
        Get
            Return ResourceManager.GetString("DownloadedParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadedRepositoriesColon() As String
        Get
            Return ResourceManager.GetString("DownloadedRepositoriesColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadingParameter() As String
        Get
            Return ResourceManager.GetString("DownloadingParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadingUpdateParameterParenthesesParameter() As String
        Get
            Return ResourceManager.GetString("DownloadingUpdateParameterParenthesesParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadParameter() As String
        Get
            Return ResourceManager.GetString("DownloadParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("DownloadParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadSizeColon() As String
        Get
            Return ResourceManager.GetString("DownloadSizeColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DragHereToCreateAFilter() As String
        Get
            Return ResourceManager.GetString("DragHereToCreateAFilter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DragHereToCreateANavigation() As String
        Get
            Return ResourceManager.GetString("DragHereToCreateANavigation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DragTheRepositoriesOfThisLocalDatabaseToTheRightPanel() As String
        Get
            Return ResourceManager.GetString("DragTheRepositoriesOfThisLocalDatabaseToTheRightPanel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DragToTheRightPanelTheColumnsByWhichWantSortTheQuery() As String
        Get
            Return ResourceManager.GetString("DragToTheRightPanelTheColumnsByWhichWantSortTheQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DropDownSelector() As String
        Get
            Return ResourceManager.GetString("DropDownSelector", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DropProcedureParameter() As String
        Get
            Return ResourceManager.GetString("DropProcedureParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DropTableParameter() As String
        Get
            Return ResourceManager.GetString("DropTableParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DropTables() As String
        Get
            Return ResourceManager.GetString("DropTables", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DropViewParameter() As String
        Get
            Return ResourceManager.GetString("DropViewParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DsnOrConnectionStringColon() As String
        Get
            Return ResourceManager.GetString("DsnOrConnectionStringColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Duplicate() As String
        Get
            Return ResourceManager.GetString("Duplicate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DuplicateItem() As String
        Get
            Return ResourceManager.GetString("DuplicateItem", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DuplicatePanel() As String
        Get
            Return ResourceManager.GetString("DuplicatePanel", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DuplicateReport() As String
        Get
            Return ResourceManager.GetString("DuplicateReport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DuplicateSheet() As String
        Get
            Return ResourceManager.GetString("DuplicateSheet", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DuplicateView() As String
        Get
            Return ResourceManager.GetString("DuplicateView", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Duration() As String
        Get
            Return ResourceManager.GetString("Duration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DynamicTable() As String
        Get
            Return ResourceManager.GetString("DynamicTable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EachRowActionExecutedSuccessfully() As String
        Get
            Return ResourceManager.GetString("EachRowActionExecutedSuccessfully", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Echo() As String
        Get
            Return ResourceManager.GetString("Echo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edit() As String
        Get
            Return ResourceManager.GetString("Edit", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditBinding() As String
        Get
            Return ResourceManager.GetString("EditBinding", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditCatalogDocumentation() As String
        Get
            Return ResourceManager.GetString("EditCatalogDocumentation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditConnection() As String
        Get
            Return ResourceManager.GetString("EditConnection", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditCsv() As String
        Get
            Return ResourceManager.GetString("EditCsv", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditDocumentation() As String
        Get
            Return ResourceManager.GetString("EditDocumentation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditedFileParameterBetweenAccents() As String
        Get
            Return ResourceManager.GetString("EditedFileParameterBetweenAccents", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditElement() As String
        Get
            Return ResourceManager.GetString("EditElement", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditExpression() As String
        Get
            Return ResourceManager.GetString("EditExpression", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Edition() As String
        Get
            Return ResourceManager.GetString("Edition", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditManually() As String
        Get
            Return ResourceManager.GetString("EditManually", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditQuery() As String
        Get
            Return ResourceManager.GetString("EditQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditReport() As String
        Get
            Return ResourceManager.GetString("EditReport", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EditView() As String
        Get
            Return ResourceManager.GetString("EditView", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ElementTypeColon() As String
        Get
            Return ResourceManager.GetString("ElementTypeColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmailColon() As String
        Get
            Return ResourceManager.GetString("EmailColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmailConfiguration() As String
        Get
            Return ResourceManager.GetString("EmailConfiguration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmailCredentials() As String
        Get
            Return ResourceManager.GetString("EmailCredentials", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmailNotSendedParenthesesBecauseIsTesting() As String
        Get
            Return ResourceManager.GetString("EmailNotSendedParenthesesBecauseIsTesting", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmailSended() As String
        Get
            Return ResourceManager.GetString("EmailSended", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmailSentToParameter() As String
        Get
            Return ResourceManager.GetString("EmailSentToParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmergencyStart() As String
        Get
            Return ResourceManager.GetString("EmergencyStart", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EmfImage() As String
        Get
            Return ResourceManager.GetString("EmfImage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Enable() As String
        Get
            Return ResourceManager.GetString("Enable", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Enabled() As String
        Get
            Return ResourceManager.GetString("Enabled", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnableFilter() As String
        Get
            Return ResourceManager.GetString("EnableFilter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnableManualDedicationImputation() As String
        Get
            Return ResourceManager.GetString("EnableManualDedicationImputation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnableParenthesesParameterColumns() As String
        Get
            Return ResourceManager.GetString("EnableParenthesesParameterColumns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnableSsl() As String
        Get
            Return ResourceManager.GetString("EnableSsl", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Encrypt() As String
        Get
            Return ResourceManager.GetString("Encrypt", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EndActionExecutedSuccessfully() As String
        Get
            Return ResourceManager.GetString("EndActionExecutedSuccessfully", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EndDate() As String
        Get
            Return ResourceManager.GetString("EndDate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EndDateColon() As String
        Get
            Return ResourceManager.GetString("EndDateColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EndProcess() As String
        Get
            Return ResourceManager.GetString("EndProcess", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EndsWith() As String
        Get
            Return ResourceManager.GetString("EndsWith", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property English() As String
        Get
            Return ResourceManager.GetString("English", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnsureTheIisServerIsStoppedAtThisTime() As String
        Get
            Return ResourceManager.GetString("EnsureTheIisServerIsStoppedAtThisTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnterAQueryThatReturnsInformationAboutTheSystemLastLoads() As String
        Get
            Return ResourceManager.GetString("EnterAQueryThatReturnsInformationAboutTheSystemLastLoads", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnterBasicInformationForTheNewETLProjectDotTheProjectIsSavedFnFolderAndContainsAllCodeNeededToCreateDataDarehouseFromOneOrMoreSources() As String
        Get
            Return ResourceManager.GetString("EnterBasicInformationForTheNewETLProjectDotTheProjectIsSavedFnFolderAndContainsAllCo" &
                    "deNeededToCreateDataDarehouseFromOneOrMoreSources", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnterTheEmailOrNameOfTheNewUserColon() As String
        Get
            Return ResourceManager.GetString("EnterTheEmailOrNameOfTheNewUserColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnterTheVariableParametersOfThisDocument() As String
        Get
            Return ResourceManager.GetString("EnterTheVariableParametersOfThisDocument", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnterValidDatabricksHostnameSuchAsExamples() As String
        Get
            Return ResourceManager.GetString("EnterValidDatabricksHostnameSuchAsExamples", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EntityAlreadyAssociatedWithDatabase() As String
        Get
            Return ResourceManager.GetString("EntityAlreadyAssociatedWithDatabase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EntityNotAssociatedWithDatabase() As String
        Get
            Return ResourceManager.GetString("EntityNotAssociatedWithDatabase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Environment() As String
        Get
            Return ResourceManager.GetString("Environment", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnvironmentHealth() As String
        Get
            Return ResourceManager.GetString("EnvironmentHealth", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnvironmentInformation() As String
        Get
            Return ResourceManager.GetString("EnvironmentInformation", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnvironmentProperties() As String
        Get
            Return ResourceManager.GetString("EnvironmentProperties", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Environments() As String
        Get
            Return ResourceManager.GetString("Environments", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnvironmentsConfiguration() As String
        Get
            Return ResourceManager.GetString("EnvironmentsConfiguration", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EnvironmentSubstitutionsColon() As String
        Get
            Return ResourceManager.GetString("EnvironmentSubstitutionsColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Equal() As String
        Get
            Return ResourceManager.GetString("Equal", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EquivalentFields() As String
        Get
            Return ResourceManager.GetString("EquivalentFields", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorColon() As String
        Get
            Return ResourceManager.GetString("ErrorColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorCreatingView() As String
        Get
            Return ResourceManager.GetString("ErrorCreatingView", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorDisplayingRequestResultParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ErrorDisplayingRequestResultParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorGettingParameter() As String
        Get
            Return ResourceManager.GetString("ErrorGettingParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorInsertingDataColonParameterParameter() As String
        Get
            Return ResourceManager.GetString("ErrorInsertingDataColonParameterParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorInstallingSydadexServer() As String
        Get
            Return ResourceManager.GetString("ErrorInstallingSydadexServer", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorLoading() As String
        Get
            Return ResourceManager.GetString("ErrorLoading", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorLocatingResourceColon() As String
        Get
            Return ResourceManager.GetString("ErrorLocatingResourceColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorMessage() As String
        Get
            Return ResourceManager.GetString("ErrorMessage", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorParameterParameter() As String
        Get
            Return ResourceManager.GetString("ErrorParameterParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorReadingWritingColonParameter() As String
        Get
            Return ResourceManager.GetString("ErrorReadingWritingColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorsHaveBeenFoundInSomeBusinessItems() As String
        Get
            Return ResourceManager.GetString("ErrorsHaveBeenFoundInSomeBusinessItems", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorWhileSendingEmailParameterBetweenParentheses_() As String
        Get
            Return ResourceManager.GetString("ErrorWhileSendingEmailParameterBetweenParentheses.", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EtlFiles() As String
        Get
            Return ResourceManager.GetString("EtlFiles", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property EtlOptions() As String
        Get
            Return ResourceManager.GetString("EtlOptions", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Eula() As String
        Get
            Return ResourceManager.GetString("Eula", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExampleColonFilterPatterns() As String
        Get
            Return ResourceManager.GetString("ExampleColonFilterPatterns", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExcelFileWithSeveralTableCannotUseUseExcelFilenameAsTableName() As String
        Get
            Return ResourceManager.GetString("ExcelFileWithSeveralTableCannotUseUseExcelFilenameAsTableName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExcelTableDump() As String
        Get
            Return ResourceManager.GetString("ExcelTableDump", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExcelTableNotFoundColonParameter() As String
        Get
            Return ResourceManager.GetString("ExcelTableNotFoundColonParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExceptionInParameter() As String
        Get
            Return ResourceManager.GetString("ExceptionInParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExclamationSeeYou() As String
        Get
            Return ResourceManager.GetString("ExclamationSeeYou", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ExclamationWelcome() As String
        Get
            Return ResourceManager.GetString("ExclamationWelcome", resourceCulture)
        End Get
    End Property

End Class
End Namespace
