Imports ValmeZo.Language

Namespace Language
Partial Public Class Literals

    '''<summary>
    '''  Looks up a localized string similar to If accessed locally, only the rules explicitly assigned in the catalog will be applied, ignoring grants or denials at the folder level..
    '''</summary>
    Public Shared ReadOnly Property IfAccessedLocallyOnlyTheRulesExplicitlyAssignedInTheCatalogWillBeAppliedIgnoringGrantsOrDenialsAtTheFolderLevel As String
        Get
            ' Every getter in this class follows the same rule: the string literal is the resource
            ' name, and it must match the entry in the compiled resources exactly, including case.
            ' ResourceManager lookups are case-sensitive unless IgnoreCase is set. A name missing
            ' from the requested culture falls back through the parent cultures to the neutral
            ' resources. A name missing everywhere yields Nothing rather than an exception, so a
            ' mistyped key shows up as blank text, not a crash.
            Return ResourceManager.GetString("IfAccessedLocallyOnlyTheRulesExplicitlyAssignedInTheCatalogWillBeAppliedIgnoringGrantsOrDenialsAtTheFolderLevel", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If a rule is defined, the last one that affects the connected user will be applied. If no assignment is applicable, the user will not have access..
    '''</summary>
    Public Shared ReadOnly Property IfARuleisDefinedTheLastOneThatAffectsTheConnectedUserWillBeAppliedIfNoAssignmentIsApplicableTheUserWillNotHaveAccess As String
        Get
            ' This text describes how rules are resolved, but it enforces nothing. Rewording the
            ' resource will not change access behaviour. Changing that behaviour will not update
            ' this text either.
            Return ResourceManager.GetString("IfARuleisDefinedTheLastOneThatAffectsTheConnectedUserWillBeAppliedIfNoAssignmentIsApplicableTheUserWillNotHaveAccess", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If you find a mistake in any translation, help us by writing to us.
    '''</summary>
    Public Shared ReadOnly Property IfFindErrorsInAnyTranslationHelpUsByWritingUsToInfoSydadexDotNet As String
        Get
            Return ResourceManager.GetString("IfFindErrorsInAnyTranslationHelpUsByWritingUsToInfoSydadexDotNet", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If no rule is defined, all users will have access..
    '''</summary>
    Public Shared ReadOnly Property IfNoRuleIsDefinedAllUsersWillHaveAccess As String
        Get
            ' This text and the one above describe two different no-rule outcomes: no rule defined
            ' versus no applicable assignment. They are separate entries and must be kept
            ' consistent by hand.
            Return ResourceManager.GetString("IfNoRuleIsDefinedAllUsersWillHaveAccess", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If the automatic updates do not work, you can download the latest version from the manufacturer&apos;s website.
    '''</summary>
    Public Shared ReadOnly Property IfTheAutomaticUpdatesDoNotWorkYouCanDownloadTheLatestVersionFromTheManufacturersWebsite As String
        Get
            ' Returns text only; no update check or download happens in this property.
            Return ResourceManager.GetString("IfTheAutomaticUpdatesDoNotWorkYouCanDownloadTheLatestVersionFromTheManufacturersWebsite", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If there is any issue, we would like to know so we can correct it. Ask have any questions, problems or issues:.
    '''</summary>
    Public Shared ReadOnly Property IfThereIsAnyIssueWeWouldLikeKnowSoWeCanCorrectItAskHaveAnyQuestionsProblemsOrIssues As String
        Get
            Return ResourceManager.GetString("IfThereIsAnyIssueWeWouldLikeKnowSoWeCanCorrectItAskHaveAnyQuestionsProblemsOrIssues", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If you check this option, SydadexServer will send the connection string to the clients and BellaLin will connect directly to this database.
    '''
    '''In the case that this database is not visible from the clients this option should be disabled in order to ensure that all the actions will be under the control of the server.
    '''</summary>
    Public Shared ReadOnly Property IfYouCheckThisOptionSydadexServerWillSendConnectionStringToClientsAndBellaLinWillConnectDirectlyToDatabase As String
        Get
            ' Both literals are constants, so the & is folded at compile time into one key
            ' identical to the property name. The split falls mid-word, between "Connect" and
            ' "DirectlyToDatabase". Adding a space, a line break or any character at the join
            ' changes the key, and the lookup then returns Nothing.
            Return ResourceManager.GetString("IfYouCheckThisOptionSydadexServerWillSendConnectionStringToClientsAndBellaLinWillConnect" &
                     "DirectlyToDatabase", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If you have a problem with the current version, you can continue using one of these versions available on your computer:.
    '''</summary>
    Public Shared ReadOnly Property IfYouHaveAProblemWithTheCurrentVersionYouCanContinueUsingOneOfTheseVersionsAvailableOnYourComputer As String
        Get
            ' Another folded-constant key, split inside "YourComputer" as "YourCom" and "puter".
            ' Rejoined, it must equal the property name character for character, or this entry
            ' silently comes back as Nothing.
            Return ResourceManager.GetString("IfYouHaveAProblemWithTheCurrentVersionYouCanContinueUsingOneOfTheseVersionsAvailableOnYourCom" &
                     "puter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to If you lose or forget your password, it cannot be recovered.
    '''</summary>
    Public Shared ReadOnly Property IfYouLoseOrForgetYourPasswordItCannotBeRecovered As String
        Get
            ' Text only: nothing here stores, checks or recovers a password.
            Return ResourceManager.GetString("IfYouLoseOrForgetYourPasswordItCannotBeRecovered", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Image.
    '''</summary>
    Public Shared ReadOnly Property Image As String
        Get
            ' Renaming a property is caught by the compiler at every call site. Changing a key
            ' literal is not caught, and only surfaces at run time as a Nothing result. Keep the
            ' literal in step with the resource entry, not with the property name.
            Return ResourceManager.GetString("Image", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Image files.
    '''</summary>
    Public Shared ReadOnly Property ImageFiles As String
        Get
            ' Each read performs a fresh lookup, and nothing is stored in this class. A change to
            ' CurrentUICulture, or to resourceCulture, therefore takes effect on the very next
            ' read.
            Return ResourceManager.GetString("ImageFiles", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Image (16×16):.
    '''</summary>
    Public Shared ReadOnly Property ImageParentheses16x16Colon As String
        Get
            ' If this key is missing from every resource set, the property returns Nothing. A
            ' member call on the result, such as .Trim, would then throw NullReferenceException.
            ' VB & concatenation treats Nothing as an empty string instead.
            Return ResourceManager.GetString("ImageParentheses16x16Colon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Image (32×32):.
    '''</summary>
    Public Shared ReadOnly Property ImageParentheses32x32Colon As String
        Get
            ' Separate key from the 16×16 variant; both must be present for both labels to
            ' translate.
            Return ResourceManager.GetString("ImageParentheses32x32Colon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Importation job (bulk).
    '''</summary>
    Public Shared ReadOnly Property ImportationJobBulkBeteenParentheses As String
        Get
            Return ResourceManager.GetString("ImportationJobBulkBeteenParentheses", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import CSV.
    '''</summary>
    Public Shared ReadOnly Property ImportCsv As String
        Get
            Return ResourceManager.GetString("ImportCsv", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Imported fields.
    '''</summary>
    Public Shared ReadOnly Property ImportedFields As String
        Get
            Return ResourceManager.GetString("ImportedFields", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Imported table.
    '''</summary>
    Public Shared ReadOnly Property ImportedTable As String
        Get
            Return ResourceManager.GetString("ImportedTable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Imported tables.
    '''</summary>
    Public Shared ReadOnly Property ImportedTables As String
        Get
            ' ImportedTable and ImportedTables are separate entries, so each language can
            ' translate singular and plural on its own terms. Choosing between them by count is
            ' the caller's job.
            Return ResourceManager.GetString("ImportedTables", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import query.
    '''</summary>
    Public Shared ReadOnly Property ImportQuery As String
        Get
            Return ResourceManager.GetString("ImportQuery", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import referenced table.
    '''</summary>
    Public Shared ReadOnly Property ImportReferencedTable As String
        Get
            Return ResourceManager.GetString("ImportReferencedTable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import report.
    '''</summary>
    Public Shared ReadOnly Property ImportReport As String
        Get
            Return ResourceManager.GetString("ImportReport", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import table.
    '''</summary>
    Public Shared ReadOnly Property ImportTable As String
        Get
            Return ResourceManager.GetString("ImportTable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import table (with alias).
    '''</summary>
    Public Shared ReadOnly Property ImportTableParenthesesWithAlias As String
        Get
            Return ResourceManager.GetString("ImportTableParenthesesWithAlias", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Impute.
    '''</summary>
    Public Shared ReadOnly Property Impute As String
        Get
            Return ResourceManager.GetString("Impute", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In case that the password is forgotten the information stored in the file could not be recovered.
    '''</summary>
    Public Shared ReadOnly Property InCaseThePasswordIsForgottenTheInformationStoredInTheFileCouldNotBeRecovered As String
        Get
            ' This only returns the warning text. No file content or password handling happens in
            ' this property.
            Return ResourceManager.GetString("InCaseThePasswordIsForgottenTheInformationStoredInTheFileCouldNotBeRecovered", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Include again.
    '''</summary>
    Public Shared ReadOnly Property IncludeAgain As String
        Get
            Return ResourceManager.GetString("IncludeAgain", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Include date in file name.
    '''</summary>
    Public Shared ReadOnly Property IncludeDateInFileName As String
        Get
            Return ResourceManager.GetString("IncludeDateInFileName", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Include error detail.
    '''</summary>
    Public Shared ReadOnly Property IncludeErrorDetail As String
        Get
            Return ResourceManager.GetString("IncludeErrorDetail", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Include final filter.
    '''</summary>
    Public Shared ReadOnly Property IncludeFinalFilter As String
        Get
            Return ResourceManager.GetString("IncludeFinalFilter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Include in the project.
    '''</summary>
    Public Shared ReadOnly Property IncludeInTheProject As String
        Get
            Return ResourceManager.GetString("IncludeInTheProject", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Incorrect file format.
    '''</summary>
    Public Shared ReadOnly Property IncorrectFileFormat As String
        Get
            Return ResourceManager.GetString("IncorrectFileFormat", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Incorrect filter.
    '''</summary>
    Public Shared ReadOnly Property IncorrectFilter As String
        Get
            Return ResourceManager.GetString("IncorrectFilter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Incorrect installation.
    '''</summary>
    Public Shared ReadOnly Property IncorrectInstallation As String
        Get
            Return ResourceManager.GetString("IncorrectInstallation", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Incorrect name definition parameter between parentheses.
    '''</summary>
    Public Shared ReadOnly Property IncorrectNameDefinitionParameterBetweenParentheses As String
        Get
            Return ResourceManager.GetString("IncorrectNameDefinitionParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Incorrect number of columns, parameter were expected.
    '''</summary>
    Public Shared ReadOnly Property IncorrectNumberOfColumnsParameterWereExpected As String
        Get
            ' The count in this message is not computed here. The property returns fixed text, and
            ' the caller must supply whatever number the message needs.
            Return ResourceManager.GetString("IncorrectNumberOfColumnsParameterWereExpected", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Index.
    '''</summary>
    Public Shared ReadOnly Property Index As String
        Get
            Return ResourceManager.GetString("Index", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Index name:.
    '''</summary>
    Public Shared ReadOnly Property IndexNameColonParameter As String
        Get
            ' Despite the "Parameter" suffix, this getter takes no argument and inserts nothing.
            ' Any value shown next to the label is supplied by the caller.
            Return ResourceManager.GetString("IndexNameColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Indicates whether variable modifications are made directly on the list or in a copy. Note: Global variables do not support this mode..
    '''</summary>
    Public Shared ReadOnly Property IndicatesWhetherVariableModificationsAreMadeDirectlyOnTheListOrInACopy As String
        Get
            Return ResourceManager.GetString("IndicatesWhetherVariableModificationsAreMadeDirectlyOnTheListOrInACopy", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Indicator.
    '''</summary>
    Public Shared ReadOnly Property Indicator As String
        Get
            Return ResourceManager.GetString("Indicator", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Indicator:.
    '''</summary>
    Public Shared ReadOnly Property IndicatorColon As String
        Get
            ' Indicator and IndicatorColon are separate resource entries. The colon lives inside
            ' the resource text, so each language controls its own punctuation and spacing.
            ' Appending ":" in code instead would bypass that.
            Return ResourceManager.GetString("IndicatorColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Indicators.
    '''</summary>
    Public Shared ReadOnly Property Indicators As String
        Get
            Return ResourceManager.GetString("Indicators", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Indices.
    '''</summary>
    Public Shared ReadOnly Property Indices As String
        Get
            ' Index and Indices are separate keys. Neither is derived from the other at run time.
            Return ResourceManager.GetString("Indices", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Information.
    '''</summary>
    Public Shared ReadOnly Property Information As String
        Get
            Return ResourceManager.GetString("Information", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Information about the updates.
    '''</summary>
    Public Shared ReadOnly Property InformationAboutTheUpdatesAllUpperCase As String
        Get
            ' No case conversion happens here; the property returns the resource text exactly as
            ' stored. Any casing the property name implies has to come from the resource itself or
            ' from the caller.
            Return ResourceManager.GetString("InformationAboutTheUpdatesAllUpperCase", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Inherited authorizations.
    '''</summary>
    Public Shared ReadOnly Property InheritedAuthorizations As String
        Get
            Return ResourceManager.GetString("InheritedAuthorizations", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Inherited permissions.
    '''</summary>
    Public Shared ReadOnly Property InheritedPermissions As String
        Get
            Return ResourceManager.GetString("InheritedPermissions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Initial action executed successfully.
    '''</summary>
    Public Shared ReadOnly Property InitialActionExecutedSuccessfully As String
        Get
            Return ResourceManager.GetString("InitialActionExecutedSuccessfully", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The initialization method must be static. It is not..
    '''</summary>
    Public Shared ReadOnly Property InitializationMethodNotStaticExceptionMessage As String
        Get
            ' This exception text is looked up in the same culture as the interface labels, so its
            ' wording varies with the language in effect when it is read.
            Return ResourceManager.GetString("InitializationMethodNotStaticExceptionMessage", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Initial project:.
    '''</summary>
    Public Shared ReadOnly Property InitialProjectColon As String
        Get
            Return ResourceManager.GetString("InitialProjectColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In order to calculate join automatically is necessary select the same number of fields in the two tables..
    '''</summary>
    Public Shared ReadOnly Property InOrderToCalculateJoinAutomaticallyIsNecessarySelectSameNumberOfFieldsInTheTwoTables As String
        Get
            Return ResourceManager.GetString("InOrderToCalculateJoinAutomaticallyIsNecessarySelectSameNumberOfFieldsInTheTwoTables", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Input mode:.
    '''</summary>
    Public Shared ReadOnly Property InputModeColon As String
        Get
            Return ResourceManager.GetString("InputModeColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Insert a new user group.
    '''</summary>
    Public Shared ReadOnly Property InsertANewUserGroup As String
        Get
            Return ResourceManager.GetString("InsertANewUserGroup", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Insert code snippet.
    '''</summary>
    Public Shared ReadOnly Property InsertCodeSnippet As String
        Get
            Return ResourceManager.GetString("InsertCodeSnippet", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Insertion date:.
    '''</summary>
    Public Shared ReadOnly Property InsertionDateColon As String
        Get
            Return ResourceManager.GetString("InsertionDateColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Insert new users into users table.
    '''</summary>
    Public Shared ReadOnly Property InsertNewUsersIntoUsersTable As String
        Get
            Return ResourceManager.GetString("InsertNewUsersIntoUsersTable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installation.
    '''</summary>
    Public Shared ReadOnly Property Installation As String
        Get
            Return ResourceManager.GetString("Installation", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installation type:.
    '''</summary>
    Public Shared ReadOnly Property InstallationTypeColon As String
        Get
            Return ResourceManager.GetString("InstallationTypeColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installation type: parameter.
    '''</summary>
    Public Shared ReadOnly Property InstallationTypeColonParameter As String
        Get
            ' The getter returns the raw resource text and substitutes nothing. Any value that
            ' belongs in the message has to be added by the caller.
            Return ResourceManager.GetString("InstallationTypeColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installed programs.
    '''</summary>
    Public Shared ReadOnly Property InstalledPrograms As String
        Get
            Return ResourceManager.GetString("InstalledPrograms", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installed version:.
    '''</summary>
    Public Shared ReadOnly Property InstalledVersionColon As String
        Get
            Return ResourceManager.GetString("InstalledVersionColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installed versions.
    '''</summary>
    Public Shared ReadOnly Property InstalledVersions As String
        Get
            Return ResourceManager.GetString("InstalledVersions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Installing the latest version of SydadexServer..
    '''</summary>
    Public Shared ReadOnly Property InstallingSydadexServer As String
        Get
            ' Reading this property does not install anything; it only returns the progress text.
            Return ResourceManager.GetString("InstallingSydadexServer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Instruction.
    '''</summary>
    Public Shared ReadOnly Property Instruction As String
        Get
            Return ResourceManager.GetString("Instruction", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The instruction is not a SELECT statement.
    '''</summary>
    Public Shared ReadOnly Property InstructionNotASELECTStatement As String
        Get
            ' The key keeps "SELECT" in upper case. Normalising its casing would break the match
            ' as long as lookups are case-sensitive.
            Return ResourceManager.GetString("InstructionNotASELECTStatement", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Intelligent.
    '''</summary>
    Public Shared ReadOnly Property Intelligent As String
        Get
            Return ResourceManager.GetString("Intelligent", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Intentionally caused error.
    '''</summary>
    Public Shared ReadOnly Property IntentionallyCausedError As String
        Get
            ' Returns a message only; reading the property does not raise or cause any error
            ' itself.
            Return ResourceManager.GetString("IntentionallyCausedError", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Interface language:.
    '''</summary>
    Public Shared ReadOnly Property InterfaceLanguageColon As String
        Get
            Return ResourceManager.GetString("InterfaceLanguageColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In the definition of business item, parameter between quotes, parameter not defined. Parameters are being used..
    '''</summary>
    Public Shared ReadOnly Property InTheDefinitionOfBusinessItemParameterBetweenQuotesParameterNotDefinedParametersAreBeingUsed As String
        Get
            ' Nothing in this getter resolves the business item or the undefined name it reports.
            ' It returns the message text only.
            Return ResourceManager.GetString("InTheDefinitionOfBusinessItemParameterBetweenQuotesParameterNotDefinedParametersAreBeingUsed", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In the list.
    '''</summary>
    Public Shared ReadOnly Property InTheList As String
        Get
            Return ResourceManager.GetString("InTheList", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In the row.
    '''</summary>
    Public Shared ReadOnly Property InTheRow As String
        Get
            Return ResourceManager.GetString("InTheRow", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In the subquery.
    '''</summary>
    Public Shared ReadOnly Property InTheSubquery As String
        Get
            Return ResourceManager.GetString("InTheSubquery", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In this window you can declare session variables. These variables will only be taken into account when executing code from the RenreVo editor in this work session..
    '''</summary>
    Public Shared ReadOnly Property InThisWindowYouCanDeclareSessionVariablesTheseVariablesWillOnlyBeTakenIntoAccountWhenExecutingCodeFromTheRenreVoEditorInThisWorkSession As String
        Get
            ' Split as "Executin" and "gCodeFrom...". The halves must rejoin to
            ' "ExecutingCodeFrom" with nothing between them, or the key no longer matches the
            ' resource entry.
            Return ResourceManager.GetString("InThisWindowYouCanDeclareSessionVariablesTheseVariablesWillOnlyBeTakenIntoAccountWhenExecutin" &
                     "gCodeFromTheRenreVoEditorInThisWorkSession", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In this window you define the connection to the data warehouse and all the project sata sources..
    '''</summary>
    Public Shared ReadOnly Property InThisWindowYouDefineTheConnectionToTheDataWarehouseAndAllTheProjectSataSources As String
        Get
            Return ResourceManager.GetString("InThisWindowYouDefineTheConnectionToTheDataWarehouseAndAllTheProjectSataSources", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to In this window you define the location of all the project input and output files..
    '''</summary>
    Public Shared ReadOnly Property InThisWindowYouDefineTheLocationOfAllTheProjectInputAndOutputFiles As String
        Get
            Return ResourceManager.GetString("InThisWindowYouDefineTheLocationOfAllTheProjectInputAndOutputFiles", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invalid sentence.
    '''</summary>
    Public Shared ReadOnly Property InvalidSentence As String
        Get
            Return ResourceManager.GetString("InvalidSentence", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invalid token.
    '''</summary>
    Public Shared ReadOnly Property InvalidToken As String
        Get
            Return ResourceManager.GetString("InvalidToken", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invalid user group structure, there is recursion in the group hierarchy..
    '''</summary>
    Public Shared ReadOnly Property InvalidUserGroupStructureThereIsRecursionInTheGroupHierarchy As String
        Get
            ' The recursion this message reports is not detected here; the property only returns
            ' the text.
            Return ResourceManager.GetString("InvalidUserGroupStructureThereIsRecursionInTheGroupHierarchy", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Inverted.
    '''</summary>
    Public Shared ReadOnly Property Inverted As String
        Get
            Return ResourceManager.GetString("Inverted", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invert filter.
    '''</summary>
    Public Shared ReadOnly Property InvertFilter As String
        Get
            Return ResourceManager.GetString("InvertFilter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invert table, column x, not unique values.
    '''</summary>
    Public Shared ReadOnly Property InvertTableColumnXNotUniqueValues As String
        Get
            ' The uniqueness check the text mentions is not performed by this getter.
            Return ResourceManager.GetString("InvertTableColumnXNotUniqueValues", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is administrator.
    '''</summary>
    Public Shared ReadOnly Property IsAdministrator As String
        Get
            Return ResourceManager.GetString("IsAdministrator", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is a valid token of the project, parameter between quotes.
    '''</summary>
    Public Shared ReadOnly Property IsAValidTokenOfTheProjectParameterBetweenQuotes As String
        Get
            ' Returns the message text only; whether a token is valid is decided elsewhere, not by
            ' this lookup.
            Return ResourceManager.GetString("IsAValidTokenOfTheProjectParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is clustered:.
    '''</summary>
    Public Shared ReadOnly Property IsClusteredColonParameter As String
        Get
            ' Like the other ...ColonParameter properties, this returns only the label text; the
            ' getter has no parameter to receive a value.
            Return ResourceManager.GetString("IsClusteredColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is disabled:.
    '''</summary>
    Public Shared ReadOnly Property IsDisabledColonParameter As String
        Get
            ' Returns the label text alone; any value shown beside it is added outside this class.
            Return ResourceManager.GetString("IsDisabledColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is geographical dimension.
    '''</summary>
    Public Shared ReadOnly Property IsGeographicalDimension As String
        Get
            Return ResourceManager.GetString("IsGeographicalDimension", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is key field.
    '''</summary>
    Public Shared ReadOnly Property IsKeyField As String
        Get
            Return ResourceManager.GetString("IsKeyField", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is measure.
    '''</summary>
    Public Shared ReadOnly Property IsMeasure As String
        Get
            Return ResourceManager.GetString("IsMeasure", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is not null.
    '''</summary>
    Public Shared ReadOnly Property IsNotNull As String
        Get
            Return ResourceManager.GetString("IsNotNull", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is null.
    '''</summary>
    Public Shared ReadOnly Property IsNull As String
        Get
            Return ResourceManager.GetString("IsNull", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is nullable.
    '''</summary>
    Public Shared ReadOnly Property IsNullable As String
        Get
            Return ResourceManager.GetString("IsNullable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is nullable:.
    '''</summary>
    Public Shared ReadOnly Property IsNullableColon As String
        Get
            ' IsNullable and IsNullableColon are looked up under different keys, so a translation
            ' of one does not carry over to the other.
            Return ResourceManager.GetString("IsNullableColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is primary key:.
    '''</summary>
    Public Shared ReadOnly Property IsPrimaryKeyColonParameter As String
        Get
            ' The suffix does not add an argument; the property is a plain read-only String.
            Return ResourceManager.GetString("IsPrimaryKeyColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is static API.
    '''</summary>
    Public Shared ReadOnly Property IsStaticApi As String
        Get
            Return ResourceManager.GetString("IsStaticApi", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Issuer URL.
    '''</summary>
    Public Shared ReadOnly Property IssuerUrl As String
        Get
            Return ResourceManager.GetString("IssuerUrl", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Issues.
    '''</summary>
    Public Shared ReadOnly Property Issues As String
        Get
            Return ResourceManager.GetString("Issues", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Issues page.
    '''</summary>
    Public Shared ReadOnly Property IssuesPage As String
        Get
            Return ResourceManager.GetString("IssuesPage", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is time table.
    '''</summary>
    Public Shared ReadOnly Property IsTimeTable As String
        Get
            Return ResourceManager.GetString("IsTimeTable", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Italic.
    '''</summary>
    Public Shared ReadOnly Property IStyle As String
        Get
            ' The key is "IStyle", not the displayed word. Searching the code for the text
            ' "Italic" will not find this entry, because the resource name and the text are
            ' independent.
            Return ResourceManager.GetString("IStyle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is unique.
    '''</summary>
    Public Shared ReadOnly Property IsUnique As String
        Get
            Return ResourceManager.GetString("IsUnique", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Is unique:.
    '''</summary>
    Public Shared ReadOnly Property IsUniqueColonParameter As String
        Get
            ' IsUnique and IsUniqueColonParameter are distinct keys. This one takes no value,
            ' despite its name.
            Return ResourceManager.GetString("IsUniqueColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Italian.
    '''</summary>
    Public Shared ReadOnly Property Italian As String
        Get
            Return ResourceManager.GetString("Italian", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It allows filtering indicators and analytical functions..
    '''</summary>
    Public Shared ReadOnly Property ItAllowsFilteringIndicatorsAndAnalyticalFunctions As String
        Get
            Return ResourceManager.GetString("ItAllowsFilteringIndicatorsAndAnalyticalFunctions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It does not exists the file, parameter between quotes.
    '''</summary>
    Public Shared ReadOnly Property ItDoesNotExistsTheFileParameterBetweenQuotes As String
        Get
            ' The file name is not inserted by this getter; the returned text is exactly what the
            ' resource holds.
            Return ResourceManager.GetString("ItDoesNotExistsTheFileParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Item not found:.
    '''</summary>
    Public Shared ReadOnly Property ItemNotFoundColon As String
        Get
            Return ResourceManager.GetString("ItemNotFoundColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Item properties.
    '''</summary>
    Public Shared ReadOnly Property ItemProperties As String
        Get
            Return ResourceManager.GetString("ItemProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Item type.
    '''</summary>
    Public Shared ReadOnly Property ItemType As String
        Get
            Return ResourceManager.GetString("ItemType", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It exists more than one credential for host parameter.
    '''</summary>
    Public Shared ReadOnly Property ItExistsMoreThanOneCredentialForHostParameter As String
        Get
            ' The host is not filled in here; the property has no way to receive it.
            Return ResourceManager.GetString("ItExistsMoreThanOneCredentialForHostParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It has not been possible establish connection. It will be tried again in parameter seconds.
    '''</summary>
    Public Shared ReadOnly Property ItHasNotBeenPossibleEstablishConnectionItWillBeTriedAgainInParameterS As String
        Get
            ' The number of seconds is not part of this lookup. The caller supplies it, and
            ' nothing here checks that it matches any retry interval.
            Return ResourceManager.GetString("ItHasNotBeenPossibleEstablishConnectionItWillBeTriedAgainInParameterS", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is advisable to keep your passwords in a safe place.
    '''</summary>
    Public Shared ReadOnly Property ItIsAdvisableToKeepYourPasswordsInASafePlace As String
        Get
            ' A plain message lookup with no side effects.
            Return ResourceManager.GetString("ItIsAdvisableToKeepYourPasswordsInASafePlace", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is almost done..
    '''</summary>
    Public Shared ReadOnly Property ItIsAlmostDone As String
        Get
            Return ResourceManager.GetString("ItIsAlmostDone", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is hierarchically shown (parenthesesInHierarchicalTableView).
    '''</summary>
    Public Shared ReadOnly Property ItIsHierarchicallyShownParenthesesInHierarchicalTableView As String
        Get
            Return ResourceManager.GetString("ItIsHierarchicallyShownParenthesesInHierarchicalTableView", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is necessary to configure the exchange storage from the Redshift connection..
    '''</summary>
    Public Shared ReadOnly Property ItIsNecessaryToConfigureTheExchangeStorageFromTheRedshiftConnection As String
        Get
            ' This returns the message only; nothing here inspects the connection's configuration.
            Return ResourceManager.GetString("ItIsNecessaryToConfigureTheExchangeStorageFromTheRedshiftConnection", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is necessary to define the double quotes staging volume of this Databricks connection..
    '''</summary>
    Public Shared ReadOnly Property ItIsNecessaryToDefineTheDoubleQuotesStagingVolumeOfThisDatabricksConnection As String
        Get
            ' Text lookup only; the staging volume is neither read nor validated here.
            Return ResourceManager.GetString("ItIsNecessaryToDefineTheDoubleQuotesStagingVolumeOfThisDatabricksConnection", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is necessary to import a catalog.
    '''</summary>
    Public Shared ReadOnly Property ItIsNecessaryToImportACatalog As String
        Get
            Return ResourceManager.GetString("ItIsNecessaryToImportACatalog", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to “It is necessary to include the parameter mark.”.
    '''</summary>
    Public Shared ReadOnly Property ItIsNecessaryToIncludeTheParameterMark As String
        Get
            Return ResourceManager.GetString("ItIsNecessaryToIncludeTheParameterMark", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is needed specify where unzip.
    '''</summary>
    Public Shared ReadOnly Property ItIsNeededSpecifyWhereUnzip As String
        Get
            Return ResourceManager.GetString("ItIsNeededSpecifyWhereUnzip", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is needed to specify a value for parameter between quotes.
    '''</summary>
    Public Shared ReadOnly Property ItIsNeededToSpecifyAValueForParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("ItIsNeededToSpecifyAValueForParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is not a markdown mail.
    '''</summary>
    Public Shared ReadOnly Property ItIsNotAMarkdownMail As String
        Get
            Return ResourceManager.GetString("ItIsNotAMarkdownMail", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is not posible to edit this query.
    '''</summary>
    Public Shared ReadOnly Property ItIsNotPosibleToEditThisQuery As String
        Get
            ' A message lookup; whether a query is editable is not decided here.
            Return ResourceManager.GetString("ItIsNotPosibleToEditThisQuery", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is not posible to sort the files of this deploy.
    '''</summary>
    Public Shared ReadOnly Property ItIsNotPosibleToSortTheFilesOfThisDeploy As String
        Get
            Return ResourceManager.GetString("ItIsNotPosibleToSortTheFilesOfThisDeploy", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is not possible represent diagram of this type of query.
    '''</summary>
    Public Shared ReadOnly Property ItIsNotPossibleRepresentDiagramOfThisTypeOfQuery As String
        Get
            ' Text only; no query type is examined by this getter.
            Return ResourceManager.GetString("ItIsNotPossibleRepresentDiagramOfThisTypeOfQuery", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is not possible to automatically rename this file another file called “parameter between parentheses” already exists..
    '''</summary>
    Public Shared ReadOnly Property ItIsNotPossibleToAutomaticallyRenameThisFileAnotherFileCalledParameterBetweenParenthesesAlreadyExists As String
        Get
            ' Split as "Alre" and "adyExists". The two pieces only make sense together; editing
            ' one half without the other breaks the lookup.
            Return ResourceManager.GetString("ItIsNotPossibleToAutomaticallyRenameThisFileAnotherFileCalledParameterBetweenParenthesesAlre" &
                     "adyExists", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is not possible to save the file parameter between quotes because it contains syntax errors. Check code and try it again.
    '''</summary>
    Public Shared ReadOnly Property ItIsNotPossibleToSaveTheFileParameterBetweenQuotesBecauseItContainsSyntaxErrorsCheckCodeAndTryItAgain As String
        Get
            ' This key is longer than some that are split across two literals, yet it is kept as
            ' one literal. Either form produces the same key, so splitting or joining the literal
            ' changes nothing at run time.
            Return ResourceManager.GetString("ItIsNotPossibleToSaveTheFileParameterBetweenQuotesBecauseItContainsSyntaxErrorsCheckCodeAndTryItAgain", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is recommended to include this folder in a Git repository..
    '''</summary>
    Public Shared ReadOnly Property ItIsRecommendedToIncludeThisFolderInAGitRepository As String
        Get
            Return ResourceManager.GetString("ItIsRecommendedToIncludeThisFolderInAGitRepository", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It is the connection to the destination SQL Server database of this ETL project (typically a data warehouse).
    '''</summary>
    Public Shared ReadOnly Property ItIsTheConnectionToTheDestinationSQLServerDatabaseOfThisETLProjectParenthesesTypicallyADataWarehouse As String
        Get
            ' Split as "DataWa" and "rehouse". As with the other split keys, the break is layout
            ' only; the lookup sees the joined string.
            Return ResourceManager.GetString("ItIsTheConnectionToTheDestinationSQLServerDatabaseOfThisETLProjectParenthesesTypicallyADataWa" &
                     "rehouse", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the column list of table parameter.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheColumnListOfTableParameter As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheColumnListOfTableParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the coordinates list for the dimension, parameter between quotes.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheCoordinatesListForTheDimensionParameterBetweenQuotes As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheCoordinatesListForTheDimensionParameterBetweenQuotes", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the key list of table parameter.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheKeyListOfTableParameter As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheKeyListOfTableParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the procedure list from database.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheProcedureListFromDatabase As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheProcedureListFromDatabase", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the table information of parameter.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheTableInformationOfParameter As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheTableInformationOfParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the table list from database.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheTableListFromDatabase As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheTableListFromDatabase", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to obtain the table list of the schema, parameter.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToObtainTheTableListOfTheSchemaParameter As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToObtainTheTableListOfTheSchemaParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to open the project:.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToOpenTheProjectColonParameter As String
        Get
            ' The project name is not inserted here, and no project is opened by this lookup.
            Return ResourceManager.GetString("ItWasNotPossibleToOpenTheProjectColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to It was not possible to use this catalog.
    '''</summary>
    Public Shared ReadOnly Property ItWasNotPossibleToUseThisCatalog As String
        Get
            Return ResourceManager.GetString("ItWasNotPossibleToUseThisCatalog", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Job.
    '''</summary>
    Public Shared ReadOnly Property Job As String
        Get
            Return ResourceManager.GetString("Job", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Job:.
    '''</summary>
    Public Shared ReadOnly Property JobColon As String
        Get
            Return ResourceManager.GetString("JobColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Jobs.
    '''</summary>
    Public Shared ReadOnly Property Jobs As String
        Get
            ' Job and Jobs are independent lookups. A missing plural does not fall back to the
            ' singular; it falls back only through cultures.
            Return ResourceManager.GetString("Jobs", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Job saved locally.
    '''</summary>
    Public Shared ReadOnly Property JobSavedLocally As String
        Get
            Return ResourceManager.GetString("JobSavedLocally", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Jobs:.
    '''</summary>
    Public Shared ReadOnly Property JobsColon As String
        Get
            ' JobsColon differs from JobColon only by the plural "s" in the key. Swapping them
            ' would compile cleanly and show the wrong label.
            Return ResourceManager.GetString("JobsColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Jobs manager.
    '''</summary>
    Public Shared ReadOnly Property JobsManager As String
        Get
            Return ResourceManager.GetString("JobsManager", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Join between tables not found.
    '''</summary>
    Public Shared ReadOnly Property JoinBetweenTablesNotFound As String
        Get
            Return ResourceManager.GetString("JoinBetweenTablesNotFound", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Join date and duration of verification parameters.
    '''</summary>
    Public Shared ReadOnly Property JoinDateAndDurationOfVerificationParameters As String
        Get
            Return ResourceManager.GetString("JoinDateAndDurationOfVerificationParameters", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Join properties.
    '''</summary>
    Public Shared ReadOnly Property JoinProperties As String
        Get
            Return ResourceManager.GetString("JoinProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Joins.
    '''</summary>
    Public Shared ReadOnly Property Joins As String
        Get
            Return ResourceManager.GetString("Joins", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Joins:.
    '''</summary>
    Public Shared ReadOnly Property JoinsColon As String
        Get
            ' Joins and JoinsColon are independent entries; a missing colon variant returns
            ' Nothing even when the plain one exists.
            Return ResourceManager.GetString("JoinsColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to JPEG image.
    '''</summary>
    Public Shared ReadOnly Property JpegImage As String
        Get
            Return ResourceManager.GetString("JpegImage", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to JSON viewer.
    '''</summary>
    Public Shared ReadOnly Property JsonViewer As String
        Get
            Return ResourceManager.GetString("JsonViewer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Key.
    '''</summary>
    Public Shared ReadOnly Property Key As String
        Get
            Return ResourceManager.GetString("Key", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Key attribute:.
    '''</summary>
    Public Shared ReadOnly Property KeyAttributeColon As String
        Get
            Return ResourceManager.GetString("KeyAttributeColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Key name:.
    '''</summary>
    Public Shared ReadOnly Property KeyNameColonParameter As String
        Get
            ' A plain label lookup; nothing is substituted into the text here.
            Return ResourceManager.GetString("KeyNameColonParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Keywords:.
    '''</summary>
    Public Shared ReadOnly Property KeywordsColon As String
        Get
            Return ResourceManager.GetString("KeywordsColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Kill session.
    '''</summary>
    Public Shared ReadOnly Property KillSession As String
        Get
            ' Label text only; reading it does not end any session.
            Return ResourceManager.GetString("KillSession", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Kind of paper.
    '''</summary>
    Public Shared ReadOnly Property KindOfPaperColon As String
        Get
            Return ResourceManager.GetString("KindOfPaperColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Labels.
    '''</summary>
    Public Shared ReadOnly Property Labels As String
        Get
            Return ResourceManager.GetString("Labels", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Language.
    '''</summary>
    Public Shared ReadOnly Property Language As String
        Get
            Return ResourceManager.GetString("Language", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Language:.
    '''</summary>
    Public Shared ReadOnly Property LanguageColon As String
        Get
            ' The colon variant is a separate key from Language, so both must be present in every
            ' resource set that should show translated text.
            Return ResourceManager.GetString("LanguageColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Languages.
    '''</summary>
    Public Shared ReadOnly Property Languages As String
        Get
            Return ResourceManager.GetString("Languages", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last30Days.
    '''</summary>
    Public Shared ReadOnly Property Last30Days As String
        Get
            ' Last30Days and Last60Days are separate keys; the day count is part of the key and
            ' the text, not a value passed in.
            Return ResourceManager.GetString("Last30Days", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last60Days.
    '''</summary>
    Public Shared ReadOnly Property Last60Days As String
        Get
            Return ResourceManager.GetString("Last60Days", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last dedication.
    '''</summary>
    Public Shared ReadOnly Property LastDedication As String
        Get
            Return ResourceManager.GetString("LastDedication", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last event:.
    '''</summary>
    Public Shared ReadOnly Property LastEventColon As String
        Get
            Return ResourceManager.GetString("LastEventColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last modification.
    '''</summary>
    Public Shared ReadOnly Property LastModification As String
        Get
            Return ResourceManager.GetString("LastModification", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Lasts loads.
    '''</summary>
    Public Shared ReadOnly Property LastsLoads As String
        Get
            Return ResourceManager.GetString("LastsLoads", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last update:.
    '''</summary>
    Public Shared ReadOnly Property LastUpdateColon As String
        Get
            Return ResourceManager.GetString("LastUpdateColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Last verification.
    '''</summary>
    Public Shared ReadOnly Property LastVerification As String
        Get
            Return ResourceManager.GetString("LastVerification", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Latitude.
    '''</summary>
    Public Shared ReadOnly Property Latitude As String
        Get
            Return ResourceManager.GetString("Latitude", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Latitude field:.
    '''</summary>
    Public Shared ReadOnly Property LatitudeFieldColon As String
        Get
            Return ResourceManager.GetString("LatitudeFieldColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to LaunchApplicationOnFinish was not reported correctly.
    '''</summary>
    Public Shared ReadOnly Property LaunchApplicationOnFinishWasNotReportedCorrectly As String
        Get
            ' The text names a setting, but this getter neither reads nor reports that setting.
            Return ResourceManager.GetString("LaunchApplicationOnFinishWasNotReportedCorrectly", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Left.
    '''</summary>
    Public Shared ReadOnly Property Left As String
        Get
            Return ResourceManager.GetString("Left", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Left bottom.
    '''</summary>
    Public Shared ReadOnly Property LeftBottom As String
        Get
            Return ResourceManager.GetString("LeftBottom", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Left:.
    '''</summary>
    Public Shared ReadOnly Property LeftColon As String
        Get
            ' Left and LeftColon are separate entries; the colon is part of the stored text, not
            ' added here.
            Return ResourceManager.GetString("LeftColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Left top.
    '''</summary>
    Public Shared ReadOnly Property LeftTop As String
        Get
            Return ResourceManager.GetString("LeftTop", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Legend.
    '''</summary>
    Public Shared ReadOnly Property Legend As String
        Get
            Return ResourceManager.GetString("Legend", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Length.
    '''</summary>
    Public Shared ReadOnly Property Length As String
        Get
            Return ResourceManager.GetString("Length", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Less than.
    '''</summary>
    Public Shared ReadOnly Property LessThan As String
        Get
            Return ResourceManager.GetString("LessThan", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Less than or equal to.
    '''</summary>
    Public Shared ReadOnly Property LessThanOrEqualTo As String
        Get
            Return ResourceManager.GetString("LessThanOrEqualTo", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Like pattern.
    '''</summary>
    Public Shared ReadOnly Property LikePattern As String
        Get
            Return ResourceManager.GetString("LikePattern", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Limit:.
    '''</summary>
    Public Shared ReadOnly Property LimitColon As String
        Get
            Return ResourceManager.GetString("LimitColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Limit number of rows.
    '''</summary>
    Public Shared ReadOnly Property LimitNumberOfRows As String
        Get
            Return ResourceManager.GetString("LimitNumberOfRows", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Limit result.
    '''</summary>
    Public Shared ReadOnly Property LimitResult As String
        Get
            Return ResourceManager.GetString("LimitResult", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Limit results count to:.
    '''</summary>
    Public Shared ReadOnly Property LimitResultsCountToColon As String
        Get
            Return ResourceManager.GetString("LimitResultsCountToColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Line.
    '''</summary>
    Public Shared ReadOnly Property Line As String
        Get
            Return ResourceManager.GetString("Line", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Line: parameter, column: parameter.
    '''</summary>
    Public Shared ReadOnly Property LineParameterColumnParameter As String
        Get
            ' Line and column values are not inserted by this getter. Both have to be provided by
            ' the caller.
            Return ResourceManager.GetString("LineParameterColumnParameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Lines.
    '''</summary>
    Public Shared ReadOnly Property Lines As String
        Get
            Return ResourceManager.GetString("Lines", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Link text.
    '''</summary>
    Public Shared ReadOnly Property LinkText As String
        Get
            Return ResourceManager.GetString("LinkText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Link url.
    '''</summary>
    Public Shared ReadOnly Property LinkUrl As String
        Get
            Return ResourceManager.GetString("LinkUrl", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List of available assistants.
    '''</summary>
    Public Shared ReadOnly Property ListOfAvailableAssistants As String
        Get
            Return ResourceManager.GetString("ListOfAvailableAssistants", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List of memberships.
    '''</summary>
    Public Shared ReadOnly Property ListOfMemberships As String
        Get
            Return ResourceManager.GetString("ListOfMemberships", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List of user groups (administrators only).
    '''</summary>
    Public Shared ReadOnly Property ListOfUserGroupsParenthesesAdministratorsOnly As String
        Get
            ' The restriction in the text is not enforced by this getter; any caller can read the
            ' label.
            Return ResourceManager.GetString("ListOfUserGroupsParenthesesAdministratorsOnly", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List of values.
    '''</summary>
    Public Shared ReadOnly Property ListOfValues As String
        Get
            Return ResourceManager.GetString("ListOfValues", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List of values:.
    '''</summary>
    Public Shared ReadOnly Property ListOfValuesColon As String
        Get
            ' ListOfValues and ListOfValuesColon are looked up separately; neither derives from
            ' the other.
            Return ResourceManager.GetString("ListOfValuesColon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List of values (parameter).
    '''</summary>
    Public Shared ReadOnly Property ListOfValuesParameterBetweenParentheses As String
        Get
            ' Returns fixed text; the parameter the name refers to is not substituted by this
            ' property.
            Return ResourceManager.GetString("ListOfValuesParameterBetweenParentheses", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to List property has not been found.
    '''</summary>
    Public Shared ReadOnly Property ListPropertyHasNotBeenFound As String
        Get
            Return ResourceManager.GetString("ListPropertyHasNotBeenFound", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Load.
    '''</summary>
    Public Shared ReadOnly Property Load As String
        Get
            Return ResourceManager.GetString("Load", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Load column.
    '''</summary>
    Public Shared ReadOnly Property LoadColumn As String
        Get
            Return ResourceManager.GetString("LoadColumn", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Loaded main window (after parameter ms).
    '''</summary>
    Public Shared ReadOnly Property LoadedMainWindowParenthesesAfterParameterMs As String
        Get
            ' The elapsed milliseconds are not measured or inserted here; the property only
            ' returns text.
            Return ResourceManager.GetString("LoadedMainWindowParenthesesAfterParameterMs", resourceCulture)
        End Get
    End Property

End Class
End Namespace
