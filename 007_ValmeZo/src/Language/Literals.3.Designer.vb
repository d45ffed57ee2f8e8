Imports System.Globalization
Imports System.Resources

Namespace Language
Partial Public Class Literals
    
    '<summary>
    '  Busca una cadena traducida similar a Exclude.
    '</summary>
    Public Shared ReadOnly Property Exclude() As String
        Get
            Return ResourceManager.GetString("Exclude", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Excluded tables:.
    '</summary>
    Public Shared ReadOnly Property ExcludedTablesColon() As String
        Get
            Return ResourceManager.GetString("ExcludedTablesColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Exclude from the project.
    '</summary>
    Public Shared ReadOnly Property ExcludeFromTheProject() As String
        Get
            Return ResourceManager.GetString("ExcludeFromTheProject", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Exclude labels.
    '</summary>
    Public Shared ReadOnly Property ExcludeLabels() As String
        Get
            Return ResourceManager.GetString("ExcludeLabels", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Exclude this dimension from the query.
    '</summary>
    Public Shared ReadOnly Property ExcludeParameterInThisQuery() As String
        Get
            Return ResourceManager.GetString("ExcludeParameterInThisQuery", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Exclude this dimension from the report.
    '</summary>
    Public Shared ReadOnly Property ExcludeParameterInThisReport() As String
        Get
            Return ResourceManager.GetString("ExcludeParameterInThisReport", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Exclude this dimension from the sheet.
    '</summary>
    Public Shared ReadOnly Property ExcludeParameterInThisSheet() As String
        Get
            Return ResourceManager.GetString("ExcludeParameterInThisSheet", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Excludes those records with no data in any indicator.
    '</summary>
    Public Shared ReadOnly Property ExcludesThoseRecordsWithNoDataInAnyIndicator() As String
        Get
            Return ResourceManager.GetString("ExcludesThoseRecordsWithNoDataInAnyIndicator", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Exclusions.
    '</summary>
    Public Shared ReadOnly Property Exclusions() As String
        Get
            Return ResourceManager.GetString("Exclusions", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executable:.
    '</summary>
    Public Shared ReadOnly Property ExecutableColon() As String
        Get
            Return ResourceManager.GetString("ExecutableColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executable files.
    '</summary>
    Public Shared ReadOnly Property ExecutableFiles() As String
        Get
            Return ResourceManager.GetString("ExecutableFiles", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute.
    '</summary>
    Public Shared ReadOnly Property Execute() As String
        Get
            Return ResourceManager.GetString("Execute", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executed.
    '</summary>
    Public Shared ReadOnly Property Executed() As String
        Get
            Return ResourceManager.GetString("Executed", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executed in parameter{S}.
    '</summary>
    Public Shared ReadOnly Property ExecutedInParameterS() As String
        Get
            Return ResourceManager.GetString("ExecutedInParameterS", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executed parameter actions (parameter between parentheses) in parameter{S}.
    '</summary>
    Public Shared ReadOnly Property ExecutedParameterActionsParameterBetweenParenthesesInParameterS() As String
        Get
            Return ResourceManager.GetString("ExecutedParameterActionsParameterBetweenParenthesesInParameterS", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute from here.
    '</summary>
    Public Shared ReadOnly Property ExecuteFromHere() As String
        Get
            Return ResourceManager.GetString("ExecuteFromHere", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute load.
    '</summary>
    Public Shared ReadOnly Property ExecuteLoad() As String
        Get
            Return ResourceManager.GetString("ExecuteLoad", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute loads.
    '</summary>
    Public Shared ReadOnly Property ExecuteLoads() As String
        Get
            Return ResourceManager.GetString("ExecuteLoads", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute on command line.
    '</summary>
    Public Shared ReadOnly Property ExecuteOnCommandLine() As String
        Get
            Return ResourceManager.GetString("ExecuteOnCommandLine", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute &quot;parameter&quot;.
    '</summary>
    Public Shared ReadOnly Property ExecuteParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ExecuteParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute procedure &quot;parameter&quot;.
    '</summary>
    Public Shared ReadOnly Property ExecuteProcedureParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ExecuteProcedureParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute queries automatically.
    '</summary>
    Public Shared ReadOnly Property ExecuteQueriesAutomatically() As String
        Get
            Return ResourceManager.GetString("ExecuteQueriesAutomatically", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute restoring command.
    '</summary>
    Public Shared ReadOnly Property ExecuteRestoreCommand() As String
        Get
            Return ResourceManager.GetString("ExecuteRestoreCommand", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execute this job.
    '</summary>
    Public Shared ReadOnly Property ExecuteThisJob() As String
        Get
            Return ResourceManager.GetString("ExecuteThisJob", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executing....
    '</summary>
    Public Shared ReadOnly Property Executing() As String
        Get
            Return ResourceManager.GetString("Executing", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executing actions.
    '</summary>
    Public Shared ReadOnly Property ExecutingActions() As String
        Get
            Return ResourceManager.GetString("ExecutingActions", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executing BigQuery load (parameter between parentheses).
    '</summary>
    Public Shared ReadOnly Property ExecutingBigQueryLoadParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ExecutingBigQueryLoadParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executing copy (parameter between parentheses).
    '</summary>
    Public Shared ReadOnly Property ExecutingCopyParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ExecutingCopyParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executing….
    '</summary>
    Public Shared ReadOnly Property ExecutingElipsis() As String
        Get
            Return ResourceManager.GetString("ExecutingElipsis", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Executing SELECT on parameter{S}.
    '</summary>
    Public Shared ReadOnly Property ExecutingSELECTOnParameter() As String
        Get
            Return ResourceManager.GetString("ExecutingSELECTOnParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execution batch.
    '</summary>
    Public Shared ReadOnly Property ExecutionBatch() As String
        Get
            Return ResourceManager.GetString("ExecutionBatch", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execution complete.
    '</summary>
    Public Shared ReadOnly Property ExecutionComplete() As String
        Get
            Return ResourceManager.GetString("ExecutionComplete", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execution directory:.
    '</summary>
    Public Shared ReadOnly Property ExecutionDirectoryColon() As String
        Get
            Return ResourceManager.GetString("ExecutionDirectoryColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Execution instruction.
    '</summary>
    Public Shared ReadOnly Property ExecutionInstruction() As String
        Get
            Return ResourceManager.GetString("ExecutionInstruction", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expand All.
    '</summary>
    Public Shared ReadOnly Property ExpandAll() As String
        Get
            Return ResourceManager.GetString("ExpandAll", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expand children.
    '</summary>
    Public Shared ReadOnly Property ExpandChildren() As String
        Get
            Return ResourceManager.GetString("ExpandChildren", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expected version.
    '</summary>
    Public Shared ReadOnly Property ExpectedVersion() As String
        Get
            Return ResourceManager.GetString("ExpectedVersion", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expiration date:.
    '</summary>
    Public Shared ReadOnly Property ExpirationDateColon() As String
        Get
            Return ResourceManager.GetString("ExpirationDateColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Explorer.
    '</summary>
    Public Shared ReadOnly Property Explorer() As String
        Get
            Return ResourceManager.GetString("Explorer", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export.
    '</summary>
    Public Shared ReadOnly Property Export() As String
        Get
            Return ResourceManager.GetString("Export", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export catalog as JSON.
    '</summary>
    Public Shared ReadOnly Property ExportCatalogAsJSON() As String
        Get
            Return ResourceManager.GetString("ExportCatalogAsJSON", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export CSV.
    '</summary>
    Public Shared ReadOnly Property ExportCsv() As String
        Get
            Return ResourceManager.GetString("ExportCsv", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export finished (parameter rows).
    '</summary>
    Public Shared ReadOnly Property ExportFinishedParenthesesParameterRows() As String
        Get
            Return ResourceManager.GetString("ExportFinishedParenthesesParameterRows", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export folder:.
    '</summary>
    Public Shared ReadOnly Property ExportFolderColon() As String
        Get
            Return ResourceManager.GetString("ExportFolderColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export in the temporary folder.
    '</summary>
    Public Shared ReadOnly Property ExportInTheTemporaryFolder() As String
        Get
            Return ResourceManager.GetString("ExportInTheTemporaryFolder", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Export to Excel.
    '</summary>
    Public Shared ReadOnly Property ExportToExcel() As String
        Get
            Return ResourceManager.GetString("ExportToExcel", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a The expression has already been set.
    '</summary>
    Public Shared ReadOnly Property ExpressionAlreadyBeenSetted() As String
        Get
            Return ResourceManager.GetString("ExpressionAlreadyBeenSetted", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expression:.
    '</summary>
    Public Shared ReadOnly Property ExpressionColon() As String
        Get
            Return ResourceManager.GetString("ExpressionColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expression editor.
    '</summary>
    Public Shared ReadOnly Property ExpressionEditor() As String
        Get
            Return ResourceManager.GetString("ExpressionEditor", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expression filter:.
    '</summary>
    Public Shared ReadOnly Property ExpressionFilterColon() As String
        Get
            Return ResourceManager.GetString("ExpressionFilterColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Expression for description.
    '</summary>
    Public Shared ReadOnly Property ExpressionForDescription() As String
        Get
            Return ResourceManager.GetString("ExpressionForDescription", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Extended properties.
    '</summary>
    Public Shared ReadOnly Property ExtendedProperties() As String
        Get
            Return ResourceManager.GetString("ExtendedProperties", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Extended properties:.
    '</summary>
    Public Shared ReadOnly Property ExtendedPropertiesColon() As String
        Get
            Return ResourceManager.GetString("ExtendedPropertiesColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Fact table.
    '</summary>
    Public Shared ReadOnly Property FactTable() As String
        Get
            Return ResourceManager.GetString("FactTable", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Failed to find property (parameter between quotes) in object type (parameter between quotes): (parameter).
    '</summary>
    Public Shared ReadOnly Property FailedToFindPropertyParameterBetweenQuotesInObjectTypeParameterBetweenQuotesParameter() As String
        Get
            Return ResourceManager.GetString("FailedToFindPropertyParameterBetweenQuotesInObjectTypeParameterBetweenQuotesParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Failed to get sign in response.
    '</summary>
    Public Shared ReadOnly Property FailedToGetSignInResponse() As String
        Get
            Return ResourceManager.GetString("FailedToGetSignInResponse", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Failed to get sign out response.
    '</summary>
    Public Shared ReadOnly Property FailedToGetSignOutResponse() As String
        Get
            Return ResourceManager.GetString("FailedToGetSignOutResponse", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Failed to open sign in page.
    '</summary>
    Public Shared ReadOnly Property FailedToOpenSignInPage() As String
        Get
            Return ResourceManager.GetString("FailedToOpenSignInPage", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Failed to open sign out page.
    '</summary>
    Public Shared ReadOnly Property FailedToOpenSignOutPage() As String
        Get
            Return ResourceManager.GetString("FailedToOpenSignOutPage", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Failed to set property (parameter between quotes): (parameter).
    '</summary>
    Public Shared ReadOnly Property FailedToSetPropertyParameterBetweenQuotesParameter() As String
        Get
            Return ResourceManager.GetString("FailedToSetPropertyParameterBetweenQuotesParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Longitude field:.
    '</summary>
    Public Shared ReadOnly Property FieldLongitudeColon() As String
        Get
            Return ResourceManager.GetString("FieldLongitudeColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Field name:.
    '</summary>
    Public Shared ReadOnly Property FieldNameColon() As String
        Get
            Return ResourceManager.GetString("FieldNameColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Fields.
    '</summary>
    Public Shared ReadOnly Property Fields() As String
        Get
            Return ResourceManager.GetString("Fields", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Fields:.
    '</summary>
    Public Shared ReadOnly Property FieldsColon() As String
        Get
            Return ResourceManager.GetString("FieldsColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File.
    '</summary>
    Public Shared ReadOnly Property File() As String
        Get
            Return ResourceManager.GetString("File", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File copied: (parameter).
    '</summary>
    Public Shared ReadOnly Property FileCopiedColonParameter() As String
        Get
            Return ResourceManager.GetString("FileCopiedColonParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File name to load not specified.
    '</summary>
    Public Shared ReadOnly Property FileNameToLoadNotSpecified() As String
        Get
            Return ResourceManager.GetString("FileNameToLoadNotSpecified", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a The file is not equal to the parameter. This may be because, depending on the file, the &apos;Include first column headings&apos; option of the Format area of the Documents panel has changed with respect to the document report..
    '</summary>
    Public Shared ReadOnly Property FileNotEqualParameterExceptionMessage() As String
        Get
            Return ResourceManager.GetString("FileNotEqualParameterExceptionMessage", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File not exists:.
    '</summary>
    Public Shared ReadOnly Property FileNotExistsColon() As String
        Get
            Return ResourceManager.GetString("FileNotExistsColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File not found in the archive.
    '</summary>
    Public Shared ReadOnly Property FileNotFoundInTheArchive() As String
        Get
            Return ResourceManager.GetString("FileNotFoundInTheArchive", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a The file (parameter) could not be found or is not accessible. Be sure to indicate the drive, folder and file name (default: C:\Info.txt) correctly..
    '</summary>
    Public Shared ReadOnly Property FileNotFoundOrNotAccessibleExceptionMessage() As String
        Get
            Return ResourceManager.GetString("FileNotFoundOrNotAccessibleExceptionMessage", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File not found: (parameter).
    '</summary>
    Public Shared ReadOnly Property FileNotFoundParameter() As String
        Get
            Return ResourceManager.GetString("FileNotFoundParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File of (parameter) MB uploaded to: (parameter).
    '</summary>
    Public Shared ReadOnly Property FileOfParameterMbUploadedToColonParameter() As String
        Get
            Return ResourceManager.GetString("FileOfParameterMbUploadedToColonParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File path:.
    '</summary>
    Public Shared ReadOnly Property FilePathColon() As String
        Get
            Return ResourceManager.GetString("FilePathColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File removed from recent list.
    '</summary>
    Public Shared ReadOnly Property FileRemovedFromRecentList() As String
        Get
            Return ResourceManager.GetString("FileRemovedFromRecentList", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Files.
    '</summary>
    Public Shared ReadOnly Property Files() As String
        Get
            Return ResourceManager.GetString("Files", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File size (Bytes: (parameter)).
    '</summary>
    Public Shared ReadOnly Property FileSizeBytesBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("FileSizeBytesBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Files sizes.
    '</summary>
    Public Shared ReadOnly Property FilesSizes() As String
        Get
            Return ResourceManager.GetString("FilesSizes", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a File to save not specified.
    '</summary>
    Public Shared ReadOnly Property FileToSaveNotSpecified() As String
        Get
            Return ResourceManager.GetString("FileToSaveNotSpecified", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a FILE.
    '</summary>
    Public Shared ReadOnly Property FileUpperCase() As String
        Get
            Return ResourceManager.GetString("FileUpperCase", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter.
    '</summary>
    Public Shared ReadOnly Property Filter() As String
        Get
            Return ResourceManager.GetString("Filter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter business items.
    '</summary>
    Public Shared ReadOnly Property FilterBusinessItems() As String
        Get
            Return ResourceManager.GetString("FilterBusinessItems", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter catalog:.
    '</summary>
    Public Shared ReadOnly Property FilterCatalogColon() As String
        Get
            Return ResourceManager.GetString("FilterCatalogColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filtered (parameter).
    '</summary>
    Public Shared ReadOnly Property FilteredBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("FilteredBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter for the list of values.
    '</summary>
    Public Shared ReadOnly Property FilterForTheListOfValues() As String
        Get
            Return ResourceManager.GetString("FilterForTheListOfValues", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filtering panels.
    '</summary>
    Public Shared ReadOnly Property FilteringPanels() As String
        Get
            Return ResourceManager.GetString("FilteringPanels", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter of visible tables:.
    '</summary>
    Public Shared ReadOnly Property FilterOfVisibleTablesColon() As String
        Get
            Return ResourceManager.GetString("FilterOfVisibleTablesColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter on.
    '</summary>
    Public Shared ReadOnly Property FilterOn() As String
        Get
            Return ResourceManager.GetString("FilterOn", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter on all sheets.
    '</summary>
    Public Shared ReadOnly Property FilterOnAllSheets() As String
        Get
            Return ResourceManager.GetString("FilterOnAllSheets", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter only in this panel.
    '</summary>
    Public Shared ReadOnly Property FilterOnlyInThisPanel() As String
        Get
            Return ResourceManager.GetString("FilterOnlyInThisPanel", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter only on this sheet.
    '</summary>
    Public Shared ReadOnly Property FilterOnlyOnThisSheet() As String
        Get
            Return ResourceManager.GetString("FilterOnlyOnThisSheet", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter on the following panels.
    '</summary>
    Public Shared ReadOnly Property FilterOnTheFollowingPanels() As String
        Get
            Return ResourceManager.GetString("FilterOnTheFollowingPanels", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter properties.
    '</summary>
    Public Shared ReadOnly Property FilterProperties() As String
        Get
            Return ResourceManager.GetString("FilterProperties", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filters.
    '</summary>
    Public Shared ReadOnly Property Filters() As String
        Get
            Return ResourceManager.GetString("Filters", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filters area.
    '</summary>
    Public Shared ReadOnly Property FiltersArea() As String
        Get
            Return ResourceManager.GetString("FiltersArea", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filters of this sheet.
    '</summary>
    Public Shared ReadOnly Property FiltersOfThisSheet() As String
        Get
            Return ResourceManager.GetString("FiltersOfThisSheet", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter tables.
    '</summary>
    Public Shared ReadOnly Property FilterTables() As String
        Get
            Return ResourceManager.GetString("FilterTables", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Filter this column in dependant panels.
    '</summary>
    Public Shared ReadOnly Property FilterThisColumnInDependantPanels() As String
        Get
            Return ResourceManager.GetString("FilterThisColumnInDependantPanels", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Final actions.
    '</summary>
    Public Shared ReadOnly Property FinalActions() As String
        Get
            Return ResourceManager.GetString("FinalActions", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Final filter.
    '</summary>
    Public Shared ReadOnly Property FinalFilter() As String
        Get
            Return ResourceManager.GetString("FinalFilter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Finished with errors.
    '</summary>
    Public Shared ReadOnly Property FinishedWithErrors() As String
        Get
            Return ResourceManager.GetString("FinishedWithErrors", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a First language:.
    '</summary>
    Public Shared ReadOnly Property FirstLanguageColon() As String
        Get
            Return ResourceManager.GetString("FirstLanguageColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Flat Dark.
    '</summary>
    Public Shared ReadOnly Property FlatDark() As String
        Get
            Return ResourceManager.GetString("FlatDark", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Flat Light.
    '</summary>
    Public Shared ReadOnly Property FlatLight() As String
        Get
            Return ResourceManager.GetString("FlatLight", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Flip colors.
    '</summary>
    Public Shared ReadOnly Property FlipColors() As String
        Get
            Return ResourceManager.GetString("FlipColors", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Folder.
    '</summary>
    Public Shared ReadOnly Property Folder() As String
        Get
            Return ResourceManager.GetString("Folder", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Folder name.
    '</summary>
    Public Shared ReadOnly Property FolderName() As String
        Get
            Return ResourceManager.GetString("FolderName", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Folder name:.
    '</summary>
    Public Shared ReadOnly Property FolderNameColon() As String
        Get
            Return ResourceManager.GetString("FolderNameColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Folder properties.
    '</summary>
    Public Shared ReadOnly Property FolderProperties() As String
        Get
            Return ResourceManager.GetString("FolderProperties", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Font:.
    '</summary>
    Public Shared ReadOnly Property FontColon() As String
        Get
            Return ResourceManager.GetString("FontColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Font size:.
    '</summary>
    Public Shared ReadOnly Property FontSizeColon() As String
        Get
            Return ResourceManager.GetString("FontSizeColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a For each row.
    '</summary>
    Public Shared ReadOnly Property ForEachRow() As String
        Get
            Return ResourceManager.GetString("ForEachRow", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Foreign key.
    '</summary>
    Public Shared ReadOnly Property ForeignKey() As String
        Get
            Return ResourceManager.GetString("ForeignKey", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Foreign keys.
    '</summary>
    Public Shared ReadOnly Property ForeignKeys() As String
        Get
            Return ResourceManager.GetString("ForeignKeys", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Format.
    '</summary>
    Public Shared ReadOnly Property Format() As String
        Get
            Return ResourceManager.GetString("Format", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Format:.
    '</summary>
    Public Shared ReadOnly Property FormatColon() As String
        Get
            Return ResourceManager.GetString("FormatColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Format (parameter) columns.
    '</summary>
    Public Shared ReadOnly Property FormatParenthesesParameterColumns() As String
        Get
            Return ResourceManager.GetString("FormatParenthesesParameterColumns", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Format selection.
    '</summary>
    Public Shared ReadOnly Property FormatSelection() As String
        Get
            Return ResourceManager.GetString("FormatSelection", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Format type.
    '</summary>
    Public Shared ReadOnly Property FormatType() As String
        Get
            Return ResourceManager.GetString("FormatType", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a For more information see the help about the &apos;Add calculated field&apos; feature or display the help in the &apos;Documents&apos; panel..
    '</summary>
    Public Shared ReadOnly Property ForMoreInformationSeetheHelpAboutThe() As String
        Get
            Return ResourceManager.GetString("ForMoreInformationSeetheHelpAboutThe", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Formula.
    '</summary>
    Public Shared ReadOnly Property Formula() As String
        Get
            Return ResourceManager.GetString("Formula", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Formula:.
    '</summary>
    Public Shared ReadOnly Property FormulaColon() As String
        Get
            Return ResourceManager.GetString("FormulaColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Formula editor.
    '</summary>
    Public Shared ReadOnly Property FormulaEditor() As String
        Get
            Return ResourceManager.GetString("FormulaEditor", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Formula from existing columns in the query.
    '</summary>
    Public Shared ReadOnly Property FormulaFromExistingColumnsInQuery() As String
        Get
            Return ResourceManager.GetString("FormulaFromExistingColumnsInQuery", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Formula validated correctly.
    '</summary>
    Public Shared ReadOnly Property FormulaValidatedCorrectly() As String
        Get
            Return ResourceManager.GetString("FormulaValidatedCorrectly", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Found argument (parameter between quotes) in an unexpected position..
    '</summary>
    Public Shared ReadOnly Property FoundArgumentParameterBetweenQuotesInAnUnexpectedPosition() As String
        Get
            Return ResourceManager.GetString("FoundArgumentParameterBetweenQuotesInAnUnexpectedPosition", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Framework.NET:(parameter).
    '</summary>
    Public Shared ReadOnly Property FrameworkDotNetColonParameter() As String
        Get
            Return ResourceManager.GetString("FrameworkDotNetColonParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a French.
    '</summary>
    Public Shared ReadOnly Property French() As String
        Get
            Return ResourceManager.GetString("French", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a From left to right.
    '</summary>
    Public Shared ReadOnly Property FromLeftToRight() As String
        Get
            Return ResourceManager.GetString("FromLeftToRight", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Full catalog.
    '</summary>
    Public Shared ReadOnly Property FullCatalog() As String
        Get
            Return ResourceManager.GetString("FullCatalog", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Full name.
    '</summary>
    Public Shared ReadOnly Property FullName() As String
        Get
            Return ResourceManager.GetString("FullName", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Full name:.
    '</summary>
    Public Shared ReadOnly Property FullNameColon() As String
        Get
            Return ResourceManager.GetString("FullNameColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Full-stacked areas.
    '</summary>
    Public Shared ReadOnly Property FullStackedAreas() As String
        Get
            Return ResourceManager.GetString("FullStackedAreas", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Full-stacked bars.
    '</summary>
    Public Shared ReadOnly Property FullStackedBars() As String
        Get
            Return ResourceManager.GetString("FullStackedBars", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Function name (parameter - including the schema):.
    '</summary>
    Public Shared ReadOnly Property FunctionNameParenthesesIncludingTheSchemaColon() As String
        Get
            Return ResourceManager.GetString("FunctionNameParenthesesIncludingTheSchemaColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Functions.
    '</summary>
    Public Shared ReadOnly Property Functions() As String
        Get
            Return ResourceManager.GetString("Functions", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Funnel.
    '</summary>
    Public Shared ReadOnly Property Funnel() As String
        Get
            Return ResourceManager.GetString("Funnel", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Futuristic.
    '</summary>
    Public Shared ReadOnly Property Futuristic() As String
        Get
            Return ResourceManager.GetString("Futuristic", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Gantt.
    '</summary>
    Public Shared ReadOnly Property Gantt() As String
        Get
            Return ResourceManager.GetString("Gantt", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Gauges.
    '</summary>
    Public Shared ReadOnly Property Gauges() As String
        Get
            Return ResourceManager.GetString("Gauges", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a GAUGE.
    '</summary>
    Public Shared ReadOnly Property GaugeUpperCase() As String
        Get
            Return ResourceManager.GetString("GaugeUpperCase", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a General.
    '</summary>
    Public Shared ReadOnly Property General() As String
        Get
            Return ResourceManager.GetString("General", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a General (parameter).
    '</summary>
    Public Shared ReadOnly Property GeneralBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("GeneralBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a General options.
    '</summary>
    Public Shared ReadOnly Property GeneralOptions() As String
        Get
            Return ResourceManager.GetString("GeneralOptions", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a General properties.
    '</summary>
    Public Shared ReadOnly Property GeneralProperties() As String
        Get
            Return ResourceManager.GetString("GeneralProperties", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate cache.
    '</summary>
    Public Shared ReadOnly Property GenerateCache() As String
        Get
            Return ResourceManager.GetString("GenerateCache", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate Excel of the document.
    '</summary>
    Public Shared ReadOnly Property GenerateExcelOfTheDocument() As String
        Get
            Return ResourceManager.GetString("GenerateExcelOfTheDocument", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate job.
    '</summary>
    Public Shared ReadOnly Property GenerateJob() As String
        Get
            Return ResourceManager.GetString("GenerateJob", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate new token.
    '</summary>
    Public Shared ReadOnly Property GenerateNewToken() As String
        Get
            Return ResourceManager.GetString("GenerateNewToken", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate printable report.
    '</summary>
    Public Shared ReadOnly Property GeneratePrintableReport() As String
        Get
            Return ResourceManager.GetString("GeneratePrintableReport", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate report.
    '</summary>
    Public Shared ReadOnly Property GenerateReport() As String
        Get
            Return ResourceManager.GetString("GenerateReport", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generate table creation script.
    '</summary>
    Public Shared ReadOnly Property GenerateTableCreationScript() As String
        Get
            Return ResourceManager.GetString("GenerateTableCreationScript", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generating file….
    '</summary>
    Public Shared ReadOnly Property GeneratingFile() As String
        Get
            Return ResourceManager.GetString("GeneratingFile", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generating &quot;parameter&quot;.
    '</summary>
    Public Shared ReadOnly Property GeneratingParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("GeneratingParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generating report….
    '</summary>
    Public Shared ReadOnly Property GeneratingReportElipsis() As String
        Get
            Return ResourceManager.GetString("GeneratingReportElipsis", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generic.
    '</summary>
    Public Shared ReadOnly Property Generic() As String
        Get
            Return ResourceManager.GetString("Generic", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Generic: (parameter).
    '</summary>
    Public Shared ReadOnly Property GenericColonParameter() As String
        Get
            Return ResourceManager.GetString("GenericColonParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Geographical dimensions usage information.
    '</summary>
    Public Shared ReadOnly Property GeographicalDimensionsUsageInformation() As String
        Get
            Return ResourceManager.GetString("GeographicalDimensionsUsageInformation", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Geographic dimension.
    '</summary>
    Public Shared ReadOnly Property GeographicDimension() As String
        Get
            Return ResourceManager.GetString("GeographicDimension", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a German.
    '</summary>
    Public Shared ReadOnly Property German() As String
        Get
            Return ResourceManager.GetString("German", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a GET.
    '</summary>
    Public Shared ReadOnly Property GetCall() As String
        Get
            Return ResourceManager.GetString("GetCall", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Gets a collection of datagrid columns.
    '</summary>
    Public Shared ReadOnly Property GetsACollectionOfDatagridColumns() As String
        Get
            Return ResourceManager.GetString("GetsACollectionOfDatagridColumns", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Gets data from one user.
    '</summary>
    Public Shared ReadOnly Property GetsDataFromOneUser() As String
        Get
            Return ResourceManager.GetString("GetsDataFromOneUser", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Gets or sets a collection used to generate the datagrid content.
    '</summary>
    Public Shared ReadOnly Property GetsOrSetsACollectionUsedToGenerateTheDatagridContent() As String
        Get
            Return ResourceManager.GetString("GetsOrSetsACollectionUsedToGenerateTheDatagridContent", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Getting commits of (parameter - with Octokit)....
    '</summary>
    Public Shared ReadOnly Property GettingCommitsOfParameterParenthesesWithOctokit() As String
        Get
            Return ResourceManager.GetString("GettingCommitsOfParameterParenthesesWithOctokit", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Getting issues of (parameter - with Octokit)....
    '</summary>
    Public Shared ReadOnly Property GettingIssuesOfParameterParenthesesWithOctokit() As String
        Get
            Return ResourceManager.GetString("GettingIssuesOfParameterParenthesesWithOctokit", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Getting parameter comments of (parameter - with GraphQL)....
    '</summary>
    Public Shared ReadOnly Property GettingParameterCommentsOfParameterParenthesesWithGraphQl() As String
        Get
            Return ResourceManager.GetString("GettingParameterCommentsOfParameterParenthesesWithGraphQl", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Getting repository list (parameter - with Octokit)....
    '</summary>
    Public Shared ReadOnly Property GettingRepositoryListParenthesesWithOctokit() As String
        Get
            Return ResourceManager.GetString("GettingRepositoryListParenthesesWithOctokit", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Github account.
    '</summary>
    Public Shared ReadOnly Property GithubAccount() As String
        Get
            Return ResourceManager.GetString("GithubAccount", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a GitHub credentials.
    '</summary>
    Public Shared ReadOnly Property GitHubCredentials() As String
        Get
            Return ResourceManager.GetString("GitHubCredentials", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a GitHub is a collaborative development platform that hosts and manages source code and documents using Git version control..
    '</summary>
    Public Shared ReadOnly Property GitHubIsACollaborativeDevelopmentPlatformThatHostsAndManagesSourceCodeAndDocumentsUsingGitVersionControl() As String
        Get
            Return ResourceManager.GetString("GitHubIsACollaborativeDevelopmentPlatformThatHostsAndManagesSourceCodeAndDocumentsUsingGitVersionControl", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a GitHub manual.
    '</summary>
    Public Shared ReadOnly Property GitHubManual() As String
        Get
            Return ResourceManager.GetString("GitHubManual", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Github token:.
    '</summary>
    Public Shared ReadOnly Property GithubTokenColon() As String
        Get
            Return ResourceManager.GetString("GithubTokenColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Google authentication keys.
    '</summary>
    Public Shared ReadOnly Property GoogleAuthenticationKeys() As String
        Get
            Return ResourceManager.GetString("GoogleAuthenticationKeys", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Google authentication keys:.
    '</summary>
    Public Shared ReadOnly Property GoogleAuthenticationKeysColon() As String
        Get
            Return ResourceManager.GetString("GoogleAuthenticationKeysColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Google client ID:.
    '</summary>
    Public Shared ReadOnly Property GoogleClientIdColon() As String
        Get
            Return ResourceManager.GetString("GoogleClientIdColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Google client secret:.
    '</summary>
    Public Shared ReadOnly Property GoogleClientSecretColon() As String
        Get
            Return ResourceManager.GetString("GoogleClientSecretColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Go To Definition.
    '</summary>
    Public Shared ReadOnly Property GoToDefinition() As String
        Get
            Return ResourceManager.GetString("GoToDefinition", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Granted.
    '</summary>
    Public Shared ReadOnly Property Granted() As String
        Get
            Return ResourceManager.GetString("Granted", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Greater than.
    '</summary>
    Public Shared ReadOnly Property GreaterThan() As String
        Get
            Return ResourceManager.GetString("GreaterThan", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Greater than or equal to.
    '</summary>
    Public Shared ReadOnly Property GreaterThanOrEqualTo() As String
        Get
            Return ResourceManager.GetString("GreaterThanOrEqualTo", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Group.
    '</summary>
    Public Shared ReadOnly Property Group() As String
        Get
            Return ResourceManager.GetString("Group", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Group columns:.
    '</summary>
    Public Shared ReadOnly Property GroupColumnsColon() As String
        Get
            Return ResourceManager.GetString("GroupColumnsColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Group ID.
    '</summary>
    Public Shared ReadOnly Property GroupId() As String
        Get
            Return ResourceManager.GetString("GroupId", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Group not found, try using the distinguished names or full path (parameter between parentheses)..
    '</summary>
    Public Shared ReadOnly Property GroupNotFoundTryUsingTheDistinguishedNamesOrFullPathParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("GroupNotFoundTryUsingTheDistinguishedNamesOrFullPathParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Groups:.
    '</summary>
    Public Shared ReadOnly Property GroupsColon() As String
        Get
            Return ResourceManager.GetString("GroupsColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a GROUP.
    '</summary>
    Public Shared ReadOnly Property GroupVerb() As String
        Get
            Return ResourceManager.GetString("GroupVerb", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Has different files count. (parameter between parentheses).
    '</summary>
    Public Shared ReadOnly Property HasDiferentFilesCountDotParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("HasDiferentFilesCountDotParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Has different subfolders count. (parameter between parentheses).
    '</summary>
    Public Shared ReadOnly Property HasDiferentSubfoldersCountDotParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("HasDiferentSubfoldersCountDotParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Has errors.
    '</summary>
    Public Shared ReadOnly Property HasErrors() As String
        Get
            Return ResourceManager.GetString("HasErrors", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Has not finished after waiting for the task to finish for parameter seconds..
    '</summary>
    Public Shared ReadOnly Property HasNotFinishedAfterWaitingForParameterS() As String
        Get
            Return ResourceManager.GetString("HasNotFinishedAfterWaitingForParameterS", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Header.
    '</summary>
    Public Shared ReadOnly Property Header() As String
        Get
            Return ResourceManager.GetString("Header", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hello.
    '</summary>
    Public Shared ReadOnly Property Hello() As String
        Get
            Return ResourceManager.GetString("Hello", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Help.
    '</summary>
    Public Shared ReadOnly Property Help() As String
        Get
            Return ResourceManager.GetString("Help", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a About the &apos;(parameter)&apos; action.
    '</summary>
    Public Shared ReadOnly Property HelpActionParameter() As String
        Get
            Return ResourceManager.GetString("HelpActionParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a About the &apos;(parameter)&apos; function.
    '</summary>
    Public Shared ReadOnly Property HelpFunctionParameter() As String
        Get
            Return ResourceManager.GetString("HelpFunctionParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a About the &apos;(parameter)&apos; view.
    '</summary>
    Public Shared ReadOnly Property HelpViewParameter() As String
        Get
            Return ResourceManager.GetString("HelpViewParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hidden column.
    '</summary>
    Public Shared ReadOnly Property HiddenColumn() As String
        Get
            Return ResourceManager.GetString("HiddenColumn", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hide.
    '</summary>
    Public Shared ReadOnly Property Hide() As String
        Get
            Return ResourceManager.GetString("Hide", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hide options for creating and modifying documents.
    '</summary>
    Public Shared ReadOnly Property HideOptionsForCreatingAndModifyingDocuments() As String
        Get
            Return ResourceManager.GetString("HideOptionsForCreatingAndModifyingDocuments", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hide (parameter) columns.
    '</summary>
    Public Shared ReadOnly Property HideParenthesesParameterColumns() As String
        Get
            Return ResourceManager.GetString("HideParenthesesParameterColumns", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hide rows without data.
    '</summary>
    Public Shared ReadOnly Property HideRowsWithoutData() As String
        Get
            Return ResourceManager.GetString("HideRowsWithoutData", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hide sheets.
    '</summary>
    Public Shared ReadOnly Property HideSheets() As String
        Get
            Return ResourceManager.GetString("HideSheets", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hierarchical dimension.
    '</summary>
    Public Shared ReadOnly Property HierarchicalDimension() As String
        Get
            Return ResourceManager.GetString("HierarchicalDimension", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hierarchical table.
    '</summary>
    Public Shared ReadOnly Property HierarchicalTable() As String
        Get
            Return ResourceManager.GetString("HierarchicalTable", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hierarchy.
    '</summary>
    Public Shared ReadOnly Property Hierarchy() As String
        Get
            Return ResourceManager.GetString("Hierarchy", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a High:.
    '</summary>
    Public Shared ReadOnly Property HighColon() As String
        Get
            Return ResourceManager.GetString("HighColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Highlight compatible objects.
    '</summary>
    Public Shared ReadOnly Property HighlightCompatibleObjects() As String
        Get
            Return ResourceManager.GetString("HighlightCompatibleObjects", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a HOME.
    '</summary>
    Public Shared ReadOnly Property HomeUpperCase() As String
        Get
            Return ResourceManager.GetString("HomeUpperCase", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Horizontal.
    '</summary>
    Public Shared ReadOnly Property Horizontal() As String
        Get
            Return ResourceManager.GetString("Horizontal", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Horizontals.
    '</summary>
    Public Shared ReadOnly Property HorizontalPlural() As String
        Get
            Return ResourceManager.GetString("HorizontalPlural", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a hours.
    '</summary>
    Public Shared ReadOnly Property HoursLowercase() As String
        Get
            Return ResourceManager.GetString("HoursLowercase", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a HTML (Improved).
    '</summary>
    Public Shared ReadOnly Property HtmlImproved() As String
        Get
            Return ResourceManager.GetString("HtmlImproved", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a HTML preview.
    '</summary>
    Public Shared ReadOnly Property HtmlPreview() As String
        Get
            Return ResourceManager.GetString("HtmlPreview", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a HTTP header.
    '</summary>
    Public Shared ReadOnly Property HttpHeader() As String
        Get
            Return ResourceManager.GetString("HttpHeader", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hyperlink.
    '</summary>
    Public Shared ReadOnly Property Hyperlink() As String
        Get
            Return ResourceManager.GetString("Hyperlink", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hyperlink:.
    '</summary>
    Public Shared ReadOnly Property HyperlinkColon() As String
        Get
            Return ResourceManager.GetString("HyperlinkColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Hyperlink mode:.
    '</summary>
    Public Shared ReadOnly Property HyperlinkModeColon() As String
        Get
            Return ResourceManager.GetString("HyperlinkModeColon", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property HyphenHyphenServiceUrlColonParameter() As String
        Get
            Return ResourceManager.GetString("HyphenHyphenServiceUrlColonParameter", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Role.
    '</summary>
    Public Shared ReadOnly Property IamRole() As String
        Get
            Return ResourceManager.GetString("IamRole", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a User.
    '</summary>
    Public Shared ReadOnly Property IamUser() As String
        Get
            Return ResourceManager.GetString("IamUser", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Icon files.
    '</summary>
    Public Shared ReadOnly Property IconFiles() As String
        Get
            Return ResourceManager.GetString("IconFiles", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a ID.
    '</summary>
    Public Shared ReadOnly Property Id() As String
        Get
            Return ResourceManager.GetString("Id", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Id field:.
    '</summary>
    Public Shared ReadOnly Property IdFieldColon() As String
        Get
            Return ResourceManager.GetString("IdFieldColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Id field for map:.
    '</summary>
    Public Shared ReadOnly Property IdFieldForMapColon() As String
        Get
            Return ResourceManager.GetString("IdFieldForMapColon", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a Id of map.
    '</summary>
    Public Shared ReadOnly Property IdOfMap() As String
        Get
            Return ResourceManager.GetString("IdOfMap", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Busca una cadena traducida similar a ID:.
    '</summary>
    Public Shared ReadOnly Property IdUpperCaseColon() As String
        Get
            Return ResourceManager.GetString("IdUpperCaseColon", resourceCulture)
        End Get
    End Property
    
End Class
End Namespace
