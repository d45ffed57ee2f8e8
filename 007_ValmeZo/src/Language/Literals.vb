' Exposes each localized text of the program as a shared read-only String property that looks up
' its key, at call time, in one lazily built ResourceManager over the embedded resources of this
' class's assembly. Every getter passes its own key together with the shared resourceCulture, so
' one Culture setting governs all lookups at once, and a value of Nothing there means each
' thread's current UI culture decides. No text is cached by these properties: each read goes back
' to the manager, which keeps its own resource sets per culture, so a Culture change takes effect
' on the next property read. The System.ComponentModel import serves the EditorBrowsable
' attributes on the two infrastructure properties.
Imports System.ComponentModel

Namespace Language
<Global.System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
 Global.System.Diagnostics.DebuggerNonUserCode()>
Partial Public Class Literals
    ''' <summary>
    ''' Holds the one manager for the whole process and stays Nothing until ResourceManager is first
    ''' read. Every getter below calls the ResourceManager property rather than reading this field
    ''' directly, so no lookup can happen before the manager exists.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Protected keeps other assemblies from creating instances (DralaZa derives its own keys from it). Every
    ''' member is shared, so an instance would carry no state of its own.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' EditorBrowsable Advanced only hides the member from code completion when the editor is set
    ''' to hide advanced members. It changes nothing at compile time or run time, and callers can
    ''' still use the property normally.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' This is a plain null check. Once the field holds a manager, the branch is skipped
            ' and the same instance is returned. That keeps the manager's per-culture resource
            ' sets loaded across reads instead of rebuilding them for every property.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must equal the manifest name of the embedded resources,
                ' "ValmeZo.Literals", not this class's namespace ValmeZo.Language. The
                ' class can move to another namespace and lookups keep working. Changing this
                ' string without renaming the embedded resources makes lookups throw
                ' MissingManifestResourceException once no neutral resources are found. Satellite
                ' assemblies for other cultures are searched relative to the assembly that defines
                ' this class.
                resourceMan = New Global.System.Resources.ResourceManager("ValmeZo.Literals", GetType(Literals).Assembly)
            End If
            ' Callers after the first get this same instance, so code that needs a non-string
            ' resource can call GetObject or GetStream on it and follow the same culture fallback
            ' as the string properties.
            Return resourceMan
        End Get
    End Property

    ''' <summary>
    ''' The setter is public and shared, so any code in the process can switch the language used by
    ''' every property of this class.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            ' Returns only the stored override. When none was set, the result is Nothing and
            ' lookups use CurrentUICulture. It never reports which culture a lookup actually
            ' resolved to after fallback.
            Return resourceCulture
        End Get
        Set(value As Global.System.Globalization.CultureInfo)
            ' The field is shared rather than per thread: setting it on one thread changes the
            ' language every thread gets on its next read. Setting Nothing restores lookup by each
            ' thread's own CurrentUICulture. Strings already copied into variables or controls
            ' keep their old language until the property is read again.
            resourceCulture = value
        End Set
    End Property

    ''' <summary>
    ''' Alias, Boolean, Date, Default, Error, Function, New, Private, ReadOnly, Select, Stop and
    ''' String are Visual Basic keywords. The leading underscore keeps each property name clear of
    ''' its keyword. The key passed to GetString keeps the underscore as well, so the resource entry
    ''' must be named "_Alias" and not "Alias".
    ''' </summary>
    Public Shared ReadOnly Property _Alias() As String
        Get
            ' GetString returns Nothing when no culture in the fallback chain has this key. It
            ' throws InvalidOperationException when the entry exists but holds a non-string value.
            ' Nothing in the getter catches either outcome, so the caller sees it unchanged.
            Return ResourceManager.GetString("_Alias", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Boolean, Date and String are type keywords. Each property still returns a String, whatever
    ''' type its name mentions, because the getter only hands back the resource text.
    ''' </summary>
    Public Shared ReadOnly Property _Boolean() As String
        Get
            Return ResourceManager.GetString("_Boolean", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property _Date() As String
        Get
            Return ResourceManager.GetString("_Date", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Default is a modifier keyword for indexed properties. With the underscore this is an
    ''' ordinary shared property, so it is not made the class's default member.
    ''' </summary>
    Public Shared ReadOnly Property _Default() As String
        Get
            Return ResourceManager.GetString("_Default", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Like every getter here, it reads the resource on each call. A caller showing this text in a
    ''' loop pays one dictionary lookup per read, in exchange for always following the current
    ''' Culture.
    ''' </summary>
    Public Shared ReadOnly Property _Error() As String
        Get
            Return ResourceManager.GetString("_Error", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property _Function() As String
        Get
            Return ResourceManager.GetString("_Function", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The underscore keeps this name apart from the New keyword and from the protected constructor
    ''' of this class. The lookup key is "_New", underscore included.
    ''' </summary>
    Public Shared ReadOnly Property _New() As String
        Get
            Return ResourceManager.GetString("_New", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property _Private() As String
        Get
            Return ResourceManager.GetString("_Private", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property _ReadOnly() As String
        Get
            Return ResourceManager.GetString("_ReadOnly", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property _Select() As String
        Get
            Return ResourceManager.GetString("_Select", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Stop is a statement keyword. The underscore lets the name be used as a property, and the key
    ''' keeps the same leading underscore.
    ''' </summary>
    Public Shared ReadOnly Property _Stop() As String
        Get
            Return ResourceManager.GetString("_Stop", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property _String() As String
        Get
            Return ResourceManager.GetString("_String", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The manager's IgnoreCase is left at its default False, so the key must match the resource
    ''' name exactly in case. An entry that differs only by one capital letter is not found, and
    ''' Nothing is returned.
    ''' </summary>
    Public Shared ReadOnly Property AakWantRemoveParameterBetweenQuotesFromTheList() As String
        Get
            Return ResourceManager.GetString("AakWantRemoveParameterBetweenQuotesFromTheList", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Only the string literal given to GetString decides which entry is read. Renaming the
    ''' property alone keeps lookups working, but renaming the literal without renaming the resource
    ''' returns Nothing.
    ''' </summary>
    Public Shared ReadOnly Property About() As String
        Get
            Return ResourceManager.GetString("About", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AboutCrono() As String
        Get
            Return ResourceManager.GetString("AboutCrono", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Above() As String
        Get
            Return ResourceManager.GetString("Above", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Throughout this class the key repeats the property name character for character. Keeping
    ''' that pairing means a search for either the property or the resource entry finds the other.
    ''' </summary>
    Public Shared ReadOnly Property ANorterenDatabaseIsASetOfGithubRepositoriesThatIncludesAllYourCommitsAndIssues() As String
        Get
            Return ResourceManager.GetString("ANorterenDatabaseIsASetOfGithubRepositoriesThatIncludesAllYourCommitsAndIssues", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ACatalogHasNotBeenSetToTheEditor() As String
        Get
            Return ResourceManager.GetString("ACatalogHasNotBeenSetToTheEditor", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Accept() As String
        Get
            Return ResourceManager.GetString("Accept", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AcceptChanges() As String
        Get
            Return ResourceManager.GetString("AcceptChanges", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AccessColon() As String
        Get
            Return ResourceManager.GetString("AccessColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AccessTypeColon() As String
        Get
            Return ResourceManager.GetString("AccessTypeColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Accounts() As String
        Get
            Return ResourceManager.GetString("Accounts", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Acknowledgment() As String
        Get
            Return ResourceManager.GetString("Acknowledgment", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AConnectionMustBeSelected() As String
        Get
            Return ResourceManager.GetString("AConnectionMustBeSelected", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AConstructorWithASingleParameterHasNotBeenFoundInEditorParameterBetweenQuotesCreateConstructorToBeAbleToCreateNewElementsOfTypeParameterBetweenQuotes() As String
        Get
            ' The key is split only to keep the line short. The & of two string constants is
            ' folded at compile time into one string, so "...CreateConstructo" & "rToBe..."
            ' becomes "...CreateConstructorToBe...". Any space or character added at the join
            ' would change the key, and the lookup would return Nothing.
            Return ResourceManager.GetString("AConstructorWithASingleParameterHasNotBeenFoundInEditorParameterBetweenQuotesCreateConstructo" &
                    "rToBeAbleToCreateNewElementsOfTypeParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Action() As String
        Get
            Return ResourceManager.GetString("Action", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ActionCanceledByTheUser() As String
        Get
            Return ResourceManager.GetString("ActionCanceledByTheUser", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ActionExecutedSuccessfully() As String
        Get
            Return ResourceManager.GetString("ActionExecutedSuccessfully", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the raw resource text. Any value a caller wants to insert into it has to
    ''' be substituted by that caller, because no formatting is done here.
    ''' </summary>
    Public Shared ReadOnly Property ActionPerformedInParameterSeconds() As String
        Get
            Return ResourceManager.GetString("ActionPerformedInParameterSeconds", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Actions() As String
        Get
            Return ResourceManager.GetString("Actions", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ActionsColon() As String
        Get
            Return ResourceManager.GetString("ActionsColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Activated() As String
        Get
            Return ResourceManager.GetString("Activated", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Active() As String
        Get
            Return ResourceManager.GetString("Active", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ActiveTransactions() As String
        Get
            Return ResourceManager.GetString("ActiveTransactions", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ActivityLog() As String
        Get
            Return ResourceManager.GetString("ActivityLog", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Add() As String
        Get
            Return ResourceManager.GetString("Add", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AddAMembership() As String
        Get
            Return ResourceManager.GetString("AddAMembership", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AddCalculatedColumn() As String
        Get
            Return ResourceManager.GetString("AddCalculatedColumn", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The key is read exactly as "AddCalculatedColumnElipsis". Changing its spelling in only the
    ''' property literal or only the resource entry breaks the match.
    ''' </summary>
    Public Shared ReadOnly Property AddCalculatedColumnElipsis() As String
        Get
            Return ResourceManager.GetString("AddCalculatedColumnElipsis", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AddColumn() As String
        Get
            Return ResourceManager.GetString("AddColumn", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Addition() As String
        Get
            Return ResourceManager.GetString("Addition", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdditionalInformation() As String
        Get
            Return ResourceManager.GetString("AdditionalInformation", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdditionalTablesColon() As String
        Get
            Return ResourceManager.GetString("AdditionalTablesColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AddressColon() As String
        Get
            Return ResourceManager.GetString("AddressColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AddServerCronoExamples() As String
        Get
            Return ResourceManager.GetString("AddServerCronoExamples", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AddWhereClause() As String
        Get
            Return ResourceManager.GetString("AddWhereClause", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ADirectoryMustBeSelected() As String
        Get
            Return ResourceManager.GetString("ADirectoryMustBeSelected", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ADivideBPercentageBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ADivideBPercentageBetweenParentheses", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ADivideBRatioBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ADivideBRatioBetweenParentheses", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdjustWidthAutomatically() As String
        Get
            Return ResourceManager.GetString("AdjustWidthAutomatically", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdvancedFilter() As String
        Get
            Return ResourceManager.GetString("AdvancedFilter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdvancedFilters() As String
        Get
            Return ResourceManager.GetString("AdvancedFilters", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdvancedFormula() As String
        Get
            Return ResourceManager.GetString("AdvancedFormula", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdvancedOperators() As String
        Get
            Return ResourceManager.GetString("AdvancedOperators", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AdvancedPluralFemale() As String
        Get
            Return ResourceManager.GetString("AdvancedPluralFemale", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The code never chooses between the female and male forms. Each is a separate entry, and the
    ''' caller picks the property it needs for the word it qualifies.
    ''' </summary>
    Public Shared ReadOnly Property AdvancedPluralMale() As String
        Get
            Return ResourceManager.GetString("AdvancedPluralMale", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AFileToExecuteMustBeSelected() As String
        Get
            Return ResourceManager.GetString("AFileToExecuteMustBeSelected", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AFinalFilterIsAnAdvancedFilterThatAllowsToSelectTheRowsOfTheResultBasedOnTheValueOfTheirOwnCells() As String
        Get
            Return ResourceManager.GetString("AFinalFilterIsAnAdvancedFilterThatAllowsToSelectTheRowsOfTheResultBasedOnTheValueOfTheirOwn" &
                    "Cells", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AGenerationJobAllowsYouToAutomateTheGenerationAndEmailingOfAReportToDoThisMustBeRunWithCronoConsoleFromWindowsTaskScheduler() As String
        Get
            ' The two literals join into one key with no separator, so the piece ending in "Crono"
            ' and the piece starting with "ConsoleFrom" read as "...CronoConsoleFrom...".
            ' Re-wrapping the line must keep the characters contiguous.
            Return ResourceManager.GetString("AGenerationJobAllowsYouToAutomateTheGenerationAndEmailingOfAReportToDoThisMustBeRunWithCrono" &
                    "ConsoleFromWindowsTaskScheduler", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AGetStatementCannotContainSubqueries() As String
        Get
            Return ResourceManager.GetString("AGetStatementCannotContainSubqueries", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AggregationFunctionColon() As String
        Get
            Return ResourceManager.GetString("AggregationFunctionColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AiProvider() As String
        Get
            Return ResourceManager.GetString("AiProvider", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AJsonStatementWasExpected() As String
        Get
            Return ResourceManager.GetString("AJsonStatementWasExpected", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AliasColon() As String
        Get
            Return ResourceManager.GetString("AliasColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Alignment() As String
        Get
            Return ResourceManager.GetString("Alignment", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AlignmentColon() As String
        Get
            Return ResourceManager.GetString("AlignmentColon", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Short keys such as this one live in the same resource table as the long ones. Key length has
    ''' no effect on how the lookup is done.
    ''' </summary>
    Public Shared ReadOnly Property All() As String
        Get
            Return ResourceManager.GetString("All", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllAccountDataCorrectlyEvaluated() As String
        Get
            Return ResourceManager.GetString("AllAccountDataCorrectlyEvaluated", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("AllBetweenParentheses", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllEvents() As String
        Get
            Return ResourceManager.GetString("AllEvents", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllFemale() As String
        Get
            Return ResourceManager.GetString("AllFemale", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllJoinsHaveBeenVerifiedCorrectly() As String
        Get
            Return ResourceManager.GetString("AllJoinsHaveBeenVerifiedCorrectly", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowAddRecords() As String
        Get
            Return ResourceManager.GetString("AllowAddRecords", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowAnonymousAccess() As String
        Get
            Return ResourceManager.GetString("AllowAnonymousAccess", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowCache() As String
        Get
            Return ResourceManager.GetString("AllowCache", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowChangeTheTableSortingParenthesesToPreventSortingByClickingColumn() As String
        Get
            Return ResourceManager.GetString("AllowChangeTheTableSortingParenthesesToPreventSortingByClickingColumn", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowColumnFilter() As String
        Get
            Return ResourceManager.GetString("AllowColumnFilter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowColumnSearch() As String
        Get
            Return ResourceManager.GetString("AllowColumnSearch", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowDeleteRecords() As String
        Get
            Return ResourceManager.GetString("AllowDeleteRecords", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowFilterValuesFromColumnHeader() As String
        Get
            Return ResourceManager.GetString("AllowFilterValuesFromColumnHeader", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowHorizontalZoom() As String
        Get
            Return ResourceManager.GetString("AllowHorizontalZoom", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowListsOfValuesOfThisBusinessItem() As String
        Get
            Return ResourceManager.GetString("AllowListsOfValuesOfThisBusinessItem", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowManualDedicationImputation() As String
        Get
            Return ResourceManager.GetString("AllowManualDedicationImputation", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowReorderTheColumnsParenthesesToPreventUnintentionalModificationOfTheQuery() As String
        Get
            Return ResourceManager.GetString("AllowReorderTheColumnsParenthesesToPreventUnintentionalModificationOfTheQuery", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowSavingFilesWithSyntaxErrors() As String
        Get
            Return ResourceManager.GetString("AllowSavingFilesWithSyntaxErrors", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowsDataInput() As String
        Get
            Return ResourceManager.GetString("AllowsDataInput", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllowVerticalZoom() As String
        Get
            Return ResourceManager.GetString("AllowVerticalZoom", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllRepetitions() As String
        Get
            Return ResourceManager.GetString("AllRepetitions", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllRightsReserved() As String
        Get
            Return ResourceManager.GetString("AllRightsReserved", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllTablesAreAlreadySynchronized() As String
        Get
            Return ResourceManager.GetString("AllTablesAreAlreadySynchronized", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllTablesHaveBeenUpdatedSuccessfully() As String
        Get
            Return ResourceManager.GetString("AllTablesHaveBeenUpdatedSuccessfully", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllTheTeam() As String
        Get
            Return ResourceManager.GetString("AllTheTeam", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AllVerifiedCorrectly() As String
        Get
            Return ResourceManager.GetString("AllVerifiedCorrectly", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AlternateRowsColor() As String
        Get
            Return ResourceManager.GetString("AlternateRowsColor", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AlternativeConnection() As String
        Get
            Return ResourceManager.GetString("AlternativeConnection", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AlwaysShowZero() As String
        Get
            Return ResourceManager.GetString("AlwaysShowZero", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AmazonCredentials() As String
        Get
            Return ResourceManager.GetString("AmazonCredentials", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AmazonProfile() As String
        Get
            Return ResourceManager.GetString("AmazonProfile", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AMinusBDividedBPercentageBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("AMinusBDividedBPercentageBetweenParentheses", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ANameForThisEnvironmentMustBeEstablished() As String
        Get
            Return ResourceManager.GetString("ANameForThisEnvironmentMustBeEstablished", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnAvailableUpdateExists() As String
        Get
            Return ResourceManager.GetString("AnAvailableUpdateExists", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The lower-case and upper-case variants are separate entries. Nothing here changes case at
    ''' run time, so each culture's resources must supply both spellings.
    ''' </summary>
    Public Shared ReadOnly Property AndLowerCase() As String
        Get
            Return ResourceManager.GetString("AndLowerCase", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AndUpperCase() As String
        Get
            Return ResourceManager.GetString("AndUpperCase", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnEnvironmentWithTheSameNameAlreadyExists() As String
        Get
            Return ResourceManager.GetString("AnEnvironmentWithTheSameNameAlreadyExists", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnErrorOccurredDuringDataValidation() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredDuringDataValidation", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnErrorOccurredDuringExecution() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredDuringExecution", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnErrorOccurredDuringExecutionParenthesesExitCodeParameter() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredDuringExecutionParenthesesExitCodeParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnErrorOccurredDuringQueryExecution() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredDuringQueryExecution", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' When this text is read while the program is already failing, the getter still needs the
    ''' manager. Any exception raised by the lookup reaches the caller as it is, because nothing
    ''' here catches it.
    ''' </summary>
    Public Shared ReadOnly Property AnErrorOccurredInTheApplicationAndWillNowClose() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredInTheApplicationAndWillNowClose", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnErrorOccurredWhileReadingTheFile() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredWhileReadingTheFile", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnErrorOccurredWhileTryingToCreateTheLoginListener() As String
        Get
            Return ResourceManager.GetString("AnErrorOccurredWhileTryingToCreateTheLoginListener", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnExtendedPropertyNamedParameterBetweenQuotesAlreadyExists() As String
        Get
            Return ResourceManager.GetString("AnExtendedPropertyNamedParameterBetweenQuotesAlreadyExists", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnimateGraphic() As String
        Get
            Return ResourceManager.GetString("AnimateGraphic", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnImportedTableWithAliasParameterBetweenQuotesAlreadyExists() As String
        Get
            Return ResourceManager.GetString("AnImportedTableWithAliasParameterBetweenQuotesAlreadyExists", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnnotateEventInNorteren() As String
        Get
            Return ResourceManager.GetString("AnnotateEventInNorteren", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Anonymous() As String
        Get
            Return ResourceManager.GetString("Anonymous", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnonymousConnectionsNotAllowed() As String
        Get
            Return ResourceManager.GetString("AnonymousConnectionsNotAllowed", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The key is used exactly as written, starting with "Ano". Lookup depends only on this
    ''' literal, not on how the property name reads.
    ''' </summary>
    Public Shared ReadOnly Property AnoObjectOfTypeTypeWasExpectedButIsTypeParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AnoObjectOfTypeTypeWasExpectedButIsTypeParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnexpectedErrorOccurredDuringThisCommandExecution() As String
        Get
            Return ResourceManager.GetString("AnUnexpectedErrorOccurredDuringThisCommandExecution", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnexpectedErrorOccurredWhileExportingInformation() As String
        Get
            Return ResourceManager.GetString("AnUnexpectedErrorOccurredWhileExportingInformation", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnexpectedProblemHasOccurredWhileReadingTheEnvironmentFileParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("AnUnexpectedProblemHasOccurredWhileReadingTheEnvironmentFileParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnexpectedProblemOccurredWhileExecutingTheDatabaseQuery() As String
        Get
            Return ResourceManager.GetString("AnUnexpectedProblemOccurredWhileExecutingTheDatabaseQuery", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnexpectedProblemOccurredWhileTryingToOpenTheReport() As String
        Get
            Return ResourceManager.GetString("AnUnexpectedProblemOccurredWhileTryingToOpenTheReport", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnforeseenProblemHasOccurredWhileReadingTheProjectStatements() As String
        Get
            Return ResourceManager.GetString("AnUnforeseenProblemHasOccurredWhileReadingTheProjectStatements", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AnUnidentifiedErrorOccurredWhileSendingTheTestEmail() As String
        Get
            Return ResourceManager.GetString("AnUnidentifiedErrorOccurredWhileSendingTheTestEmail", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property APackedQueryIsAQueryOverTheResultOfAnotherQueryThisWindowIndicatesTheColumnsThatWillBeDisplayedInTheFinalResultAndHowEachShouldBeAdded() As String
        Get
            ' As with the other split keys, "...WillBeDispla" & "yedInTheFinal..." compiles to the
            ' single key "...WillBeDisplayedInTheFinal...". The two parts are never looked up
            ' separately.
            Return ResourceManager.GetString("APackedQueryIsAQueryOverTheResultOfAnotherQueryThisWindowIndicatesTheColumnsThatWillBeDispla" &
                    "yedInTheFinalResultAndHowEachShouldBeAdded", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AParameterWithTheSameNameAlreadyExists() As String
        Get
            Return ResourceManager.GetString("AParameterWithTheSameNameAlreadyExists", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AParameterWithThisKeyAlreadyExists() As String
        Get
            Return ResourceManager.GetString("AParameterWithThisKeyAlreadyExists", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property APasswordProtectedDocumentCannotBeOpenedFromFileExplorer() As String
        Get
            Return ResourceManager.GetString("APasswordProtectedDocumentCannotBeOpenedFromFileExplorer", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ApiService() As String
        Get
            Return ResourceManager.GetString("ApiService", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Appearance() As String
        Get
            Return ResourceManager.GetString("Appearance", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ApplicationLoadCompleted() As String
        Get
            Return ResourceManager.GetString("ApplicationLoadCompleted", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Reading this property twice with different Culture values set in between can return
    ''' different texts. The manager resolves each call against the culture passed at that moment.
    ''' </summary>
    Public Shared ReadOnly Property ApplicationLoadedOnParameter() As String
        Get
            Return ResourceManager.GetString("ApplicationLoadedOnParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ApplicationName() As String
        Get
            Return ResourceManager.GetString("ApplicationName", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AProblemHasOccurredExecutingParameter() As String
        Get
            Return ResourceManager.GetString("AProblemHasOccurredExecutingParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AProblemHasOccurredWhileReadingTheFileParameter() As String
        Get
            Return ResourceManager.GetString("AProblemHasOccurredWhileReadingTheFileParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AProblemHasOccurredWhileReadingTheServiceParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("AProblemHasOccurredWhileReadingTheServiceParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AProblemOccurredWhileQueryingTheDatabaseStructure() As String
        Get
            Return ResourceManager.GetString("AProblemOccurredWhileQueryingTheDatabaseStructure", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AProjectMustBeSelectedToImputeANewDedication() As String
        Get
            Return ResourceManager.GetString("AProjectMustBeSelectedToImputeANewDedication", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' With Culture set to a specific culture such as es-MX, the manager tries es-MX, then es, then
    ''' the neutral resources, and the first set holding the key wins. A missing translation
    ''' therefore shows the neutral text rather than Nothing. A missing satellite assembly for a
    ''' culture falls back the same way without an exception.
    ''' </summary>
    Public Shared ReadOnly Property Arab() As String
        Get
            Return ResourceManager.GetString("Arab", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Area() As String
        Get
            Return ResourceManager.GetString("Area", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Areas() As String
        Get
            Return ResourceManager.GetString("Areas", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AReportMustBeSelected() As String
        Get
            Return ResourceManager.GetString("AReportMustBeSelected", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AreUniqueCandidatesColon() As String
        Get
            Return ResourceManager.GetString("AreUniqueCandidatesColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ArgumentsColon() As String
        Get
            Return ResourceManager.GetString("ArgumentsColon", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ArgumentsSwapped() As String
        Get
            Return ResourceManager.GetString("ArgumentsSwapped", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property Ascending() As String
        Get
            Return ResourceManager.GetString("Ascending", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ASingleQueryMustBeUsed() As String
        Get
            Return ResourceManager.GetString("ASingleQueryMustBeUsed", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property ASingleSentenceMustBeUsed() As String
        Get
            Return ResourceManager.GetString("ASingleSentenceMustBeUsed", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' ResourceManager lookups can be made from several threads at once. These shared getters keep
    ''' no state of their own beyond the manager and the culture field, so concurrent reads of the
    ''' same property each return the resolved text.
    ''' </summary>
    Public Shared ReadOnly Property AskDeleteCustomActionParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskDeleteCustomActionParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskDeleteParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskDeleteParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskDeleteTheJobParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskDeleteTheJobParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantActivateThisOption() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantActivateThisOption", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteAllBundledConfiguration() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteAllBundledConfiguration", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteBinding() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteBinding", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteTheFile() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteTheFile", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteTheJoinJoinParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteTheJoinJoinParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteTheParameterApplication() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteTheParameterApplication", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteTheParameterBranch() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteTheParameterBranch", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteThisPanel() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteThisPanel", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteThisSheet() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteThisSheet", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantDeleteThisStarColonParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantDeleteThisStarColonParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantMoveSheetToThisNewPosition() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantMoveSheetToThisNewPosition", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' Each Ask key is its own entry even where names differ by a single word, such as AskWant and
    ''' AskEnsureWant. Reusing one property where another's text is wanted returns that other
    ''' entry's text.
    ''' </summary>
    Public Shared ReadOnly Property AskEnsureWantReloadFileAndLoseChanges() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantReloadFileAndLoseChanges", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantSaveItWithErrors() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantSaveItWithErrors", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantToDeleteThisGroupOfPanels() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantToDeleteThisGroupOfPanels", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantUnprotectTheDocument() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantUnprotectTheDocument", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureWantUpdateCronoServerToVersionParameter() As String
        Get
            Return ResourceManager.GetString("AskEnsureWantUpdateCronoServerToVersionParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskEnsureYouWantToDecryptFileParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskEnsureYouWantToDecryptFileParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskSaveChanges() As String
        Get
            Return ResourceManager.GetString("AskSaveChanges", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskSaveChangesOfParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskSaveChangesOfParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteAllSelectedBusinessItems() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteAllSelectedBusinessItems", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteConnectionParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteConnectionParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteFilterParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteFilterParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteGroupParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteGroupParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteParameterRows() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteParameterRows", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteTheParameterParameter() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteTheParameterParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteTheReportParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteTheReportParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantDeleteUserParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantDeleteUserParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantRemoveParameterParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantRemoveParameterParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    ''' <summary>
    ''' The key is read exactly as "AskWantRemoveShorcutToParameterBetweenQuotes". Changing the
    ''' spelling in only the property literal or only the resource entry stops the lookup from
    ''' matching.
    ''' </summary>
    Public Shared ReadOnly Property AskWantRemoveShorcutToParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantRemoveShorcutToParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantRenameThisFileToParameter() As String
        Get
            Return ResourceManager.GetString("AskWantRenameThisFileToParameter", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantSaveChangesToTheDocumentationOfParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("AskWantSaveChangesToTheDocumentationOfParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantToAddThisFileToTheProjectDeclarationsList() As String
        Get
            Return ResourceManager.GetString("AskWantToAddThisFileToTheProjectDeclarationsList", resourceCulture)
        End Get
    End Property
    Public Shared ReadOnly Property AskWantToCheckTheseParameterJoinsLastVerificationDateColonParameterLastVerificationTimeColonParameterSeconds() As String
        Get
            ' The split falls inside a word: "...TimeColonPa" & "rameterSeconds" compiles to
            ' "...TimeColonParameterSeconds". This is the full key, and the resource entry must
            ' carry the joined form.
            Return ResourceManager.GetString("AskWantToCheckTheseParameterJoinsLastVerificationDateColonParameterLastVerificationTimeColonPa" &
                    "rameterSeconds", resourceCulture)
        End Get
    End Property
End Class
End Namespace
