''' <summary>
''' ValmeZo's texts (Inherits) and the keys only DralaZa reads (their texts in Literals.resx, DralaZa.Literals). DralaZa's
''' files read them as Literals.X (Imports ValmeZo.Language) or Language.Literals.X, which below stays DralaZa's.
''' </summary>
Friend Class Literals
    Inherits ValmeZo.Language.Literals

    ''' <summary>
    ''' One ResourceManager, created when the type is first used, finds the DralaZa.Literals
    ''' resources embedded in this assembly and any culture satellites for it. The base name must
    ''' match the .resx's namespace and file name, or every getter throws
    ''' MissingManifestResourceException.
    ''' </summary>
    Private Shared ReadOnly Texts As New Global.System.Resources.ResourceManager("DralaZa.Literals", GetType(Literals).Assembly)

    ''' <summary>
    ''' The text is looked up on every read and not cached here, so a change of Culture shows on the
    ''' next read; a caller that stored the string keeps the old language.
    ''' </summary>
    Public Shared ReadOnly Property AProblemHasOccurredDuringTheLoadJob As String
        Get
            Return Texts.GetString("AProblemHasOccurredDuringTheLoadJob", Culture)
        End Get
    End Property

    ''' <summary>
    ''' The lookup uses the quoted key, not the property's name. Renaming only the property keeps
    ''' working; renaming the key needs the same change in Literals.resx.
    ''' </summary>
    Public Shared ReadOnly Property AllImagesAreAccesibleCheck As String
        Get
            Return Texts.GetString("AllImagesAreAccesibleCheck", Culture)
        End Get
    End Property

    ''' <summary>
    ''' Culture comes from the base class. When it is Nothing, ResourceManager uses the current
    ''' thread's UI culture.
    ''' </summary>
    Public Shared ReadOnly Property AllProfilesMustInformTableNamesToPublish As String
        Get
            Return Texts.GetString("AllProfilesMustInformTableNamesToPublish", Culture)
        End Get
    End Property

    ''' <summary>
    ''' A culture whose resources lack this key falls back through its parent cultures to the
    ''' neutral resources, so a partial translation shows the neutral text instead of failing.
    ''' </summary>
    Public Shared ReadOnly Property CreateCronodoroDatabase As String
        Get
            Return Texts.GetString("CreateCronodoroDatabase", Culture)
        End Get
    End Property

    ''' <summary>
    ''' For a key that no resources contain, GetString returns Nothing instead of throwing, and a
    ''' caller passing that result to String.Format would get ArgumentNullException.
    ''' </summary>
    Public Shared ReadOnly Property CreateIssueOnGithub As String
        Get
            Return Texts.GetString("CreateIssueOnGithub", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property DestinationAmazonBucketMustBeSpecified As String
        Get
            Return Texts.GetString("DestinationAmazonBucketMustBeSpecified", Culture)
        End Get
    End Property

    ''' <summary>
    ''' Texts is Private, so DralaZa's keys are reached only through these Shared properties, read
    ''' on the type as Literals.X with no instance.
    ''' </summary>
    Public Shared ReadOnly Property DestinationDirectoryMustBeSpecified As String
        Get
            Return Texts.GetString("DestinationDirectoryMustBeSpecified", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property DestinationFolderCannotBeInsideSourceFolder As String
        Get
            Return Texts.GetString("DestinationFolderCannotBeInsideSourceFolder", Culture)
        End Get
    End Property

    ''' <summary>
    ''' If ValmeZo's Literals had a Shared member of this name, this declaration would hide it
    ''' whenever the text is read through DralaZa's Literals.
    ''' </summary>
    Public Shared ReadOnly Property DestinationTableMustBeSpecifiedIntoTargetTableTag As String
        Get
            Return Texts.GetString("DestinationTableMustBeSpecifiedIntoTargetTableTag", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property DownloadedParameterBytesParenthesesParameterMilliseconds As String
        Get
            Return Texts.GetString("DownloadedParameterBytesParenthesesParameterMilliseconds", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property DuringTestsNotPublished As String
        Get
            Return Texts.GetString("DuringTestsNotPublished", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property EnquecuedTheStatusUpdate As String
        Get
            Return Texts.GetString("EnquecuedTheStatusUpdate", Culture)
        End Get
    End Property

    ''' <summary>
    ''' ResourceManager keeps each resource set it has loaded, so after the first read in a culture,
    ''' later reads do not load the resources again.
    ''' </summary>
    Public Shared ReadOnly Property EventSavedOnNorterenColon As String
        Get
            Return Texts.GetString("EventSavedOnNorterenColon", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ExistingSnapshotInDestinationFolderNotMatchLocationInSourceFolder As String
        Get
            Return Texts.GetString("ExistingSnapshotInDestinationFolderNotMatchLocationInSourceFolder", Culture)
        End Get
    End Property

    ''' <summary>
    ''' GetString can be called from several threads at once, so texts read from background jobs
    ''' share this one instance.
    ''' </summary>
    Public Shared ReadOnly Property FolderToSynchronizeMustBeSpecified As String
        Get
            Return Texts.GetString("FolderToSynchronizeMustBeSpecified", Culture)
        End Get
    End Property

    ''' <summary>
    ''' GetString throws InvalidOperationException if the resx entry under this key holds something
    ''' other than a string.
    ''' </summary>
    Public Shared ReadOnly Property GenerateAndSaveExcelWorkbook As String
        Get
            Return Texts.GetString("GenerateAndSaveExcelWorkbook", Culture)
        End Get
    End Property

    ''' <summary>
    ''' The lookup is case-sensitive because IgnoreCase is left False on Texts, so a resx key
    ''' differing from this one only in case would not be found.
    ''' </summary>
    Public Shared ReadOnly Property IHavePreparedAnExcelWithParameterRowsAndParameterColumnsColon As String
        Get
            Return Texts.GetString("IHavePreparedAnExcelWithParameterRowsAndParameterColumnsColon", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property IfAutomaticUpdatesNotWorkYouCanFindInformationInTheFileSquirrelSetupLogBetweenQuotes As String
        Get
            Return Texts.GetString("IfAutomaticUpdatesNotWorkYouCanFindInformationInTheFileSquirrelSetupLogBetweenQuotes", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property IssueCreatedOnGithubColon As String
        Get
            Return Texts.GetString("IssueCreatedOnGithubColon", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property IssueIsNotCreatedBecauseTheJobCompletedSuccessfully As String
        Get
            Return Texts.GetString("IssueIsNotCreatedBecauseTheJobCompletedSuccessfully", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ItHasNotSenseToFindItself As String
        Get
            Return Texts.GetString("ItHasNotSenseToFindItself", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ItIsNeededInformExcelFile As String
        Get
            Return Texts.GetString("ItIsNeededInformExcelFile", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ItIsNeededRequestUri As String
        Get
            Return Texts.GetString("ItIsNeededRequestUri", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ItIsNeededToInformProfilesList As String
        Get
            Return Texts.GetString("ItIsNeededToInformProfilesList", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ItIsNotPossibleToCreateTheGoogleEventBecauseIsNecessaryToSpecifyTheStartDateBetweenQuotes As String
        Get
            Return Texts.GetString("ItIsNotPossibleToCreateTheGoogleEventBecauseIsNecessaryToSpecifyTheStartDateBetweenQuotes", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ItIsNotPossibleToCreateTheGoogleEventBecauseIsNecessaryToSpecifyTheTitleBetweenQuotes As String
        Get
            Return Texts.GetString("ItIsNotPossibleToCreateTheGoogleEventBecauseIsNecessaryToSpecifyTheTitleBetweenQuotes", Culture)
        End Get
    End Property

    ''' <summary>
    ''' Passing the inherited Culture to every lookup keeps DralaZa's texts in the same language
    ''' setting the base class holds.
    ''' </summary>
    Public Shared ReadOnly Property LoadOfParameterFilesStartsParenthesesParameterMb As String
        Get
            Return Texts.GetString("LoadOfParameterFilesStartsParenthesesParameterMb", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property LookingForDifferences As String
        Get
            Return Texts.GetString("LookingForDifferences", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property MissingMemoryLocationQuestion As String
        Get
            Return Texts.GetString("MissingMemoryLocationQuestion", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property NotNeededToDeleteFileBecauseNotExistsColonParameter As String
        Get
            Return Texts.GetString("NotNeededToDeleteFileBecauseNotExistsColonParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property NotValidXMLFileParameterBetweenParenthesesColonParameter As String
        Get
            Return Texts.GetString("NotValidXMLFileParameterBetweenParenthesesColonParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property NullProfileOrBadlyDefined As String
        Get
            Return Texts.GetString("NullProfileOrBadlyDefined", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property OutputFolderNotSpecifiedParameterBetweenParentheses As String
        Get
            Return Texts.GetString("OutputFolderNotSpecifiedParameterBetweenParentheses", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property PageToGenerateNotSpecifiedParameter As String
        Get
            Return Texts.GetString("PageToGenerateNotSpecifiedParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ParameterMessagesWillBeEnqueueToFillTheQueue As String
        Get
            Return Texts.GetString("ParameterMessagesWillBeEnqueueToFillTheQueue", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ParameterReadMessages As String
        Get
            Return Texts.GetString("ParameterReadMessages", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property QueueFullNoAdditionalMessageWillBeLoaded As String
        Get
            Return Texts.GetString("QueueFullNoAdditionalMessageWillBeLoaded", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ReadingDirectoryColonParameter As String
        Get
            Return Texts.GetString("ReadingDirectoryColonParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ReadingExcelTableColonParameter As String
        Get
            Return Texts.GetString("ReadingExcelTableColonParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SetData As String
        Get
            Return Texts.GetString("SetData", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SetTableFormat As String
        Get
            Return Texts.GetString("SetTableFormat", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SomethingIsNotRightParameterBetweenParentheses As String
        Get
            Return Texts.GetString("SomethingIsNotRightParameterBetweenParentheses", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SourceDirectoryMustBeSpecified As String
        Get
            Return Texts.GetString("SourceDirectoryMustBeSpecified", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SourceFolderCannotBeInsideDestinationFolder As String
        Get
            Return Texts.GetString("SourceFolderCannotBeInsideDestinationFolder", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property StartsBackupOfColonParameter As String
        Get
            Return Texts.GetString("StartsBackupOfColonParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property TablesBetweenQuotesPropertyMustBeDefined As String
        Get
            Return Texts.GetString("TablesBetweenQuotesPropertyMustBeDefined", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property TargetColon As String
        Get
            Return Texts.GetString("TargetColon", Culture)
        End Get
    End Property

    ''' <summary>
    ''' This key is separate from TheAssemblyNameMustNotContainSpacesOrDots below; each has its own
    ''' resx entry, so editing one text leaves the other unchanged.
    ''' </summary>
    Public Shared ReadOnly Property TheAssemblyNameCannotContainSpacesNorDots As String
        Get
            Return Texts.GetString("TheAssemblyNameCannotContainSpacesNorDots", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property TheAssemblyNameMustNotContainSpacesOrDots As String
        Get
            Return Texts.GetString("TheAssemblyNameMustNotContainSpacesOrDots", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property TheBackupStatusIsNotAsExpected As String
        Get
            Return Texts.GetString("TheBackupStatusIsNotAsExpected", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property TheLogHasNotBeenSavedLocally As String
        Get
            Return Texts.GetString("TheLogHasNotBeenSavedLocally", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property TheReleaseFileIsOnlyUpdatedInDeployMsiAllUpperCase As String
        Get
            Return Texts.GetString("TheReleaseFileIsOnlyUpdatedInDeployMsiAllUpperCase", Culture)
        End Get
    End Property

    ''' <summary>
    ''' The key is long but is matched like any other, character for character against the resx
    ''' entry.
    ''' </summary>
    Public Shared ReadOnly Property TheUpdateHasNotBeenExecutedBecauseTheCurrentInstallationIsNotCorrectDotCheckIfTheUpdateExeFileExists As String
        Get
            Return Texts.GetString("TheUpdateHasNotBeenExecutedBecauseTheCurrentInstallationIsNotCorrectDotCheckIfTheUpdateExeFileExists", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ThereIsNoFilePendingToLoad As String
        Get
            Return Texts.GetString("ThereIsNoFilePendingToLoad", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property UnexpectedProblemGeneratingThePageParameter As String
        Get
            Return Texts.GetString("UnexpectedProblemGeneratingThePageParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property UpdatingColonParameterParameter As String
        Get
            Return Texts.GetString("UpdatingColonParameterParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property VerifyingAccessToken As String
        Get
            Return Texts.GetString("VerifyingAccessToken", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property VerifyingProfileColonParameter As String
        Get
            Return Texts.GetString("VerifyingProfileColonParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ViewCreation As String
        Get
            Return Texts.GetString("ViewCreation", Culture)
        End Get
    End Property

    ''' <summary>
    ''' A new text needs both a property of this shape and a resx entry with the same key; the
    ''' property alone returns Nothing.
    ''' </summary>
    Public Shared ReadOnly Property YouCanAlsoTryToUpdateTheProgramByRunningTheFollowingCommandColon As String
        Get
            Return Texts.GetString("YouCanAlsoTryToUpdateTheProgramByRunningTheFollowingCommandColon", Culture)
        End Get
    End Property

End Class

''' <summary>
''' With Imports Sydadex.Sql, Language.X would name Sydadex.Sql's class Language: DralaZa's own Language takes the name
''' first. Both are Friend, so the programs that import DralaZa and ValmeZo.Language still see one Literals.
''' </summary>
Friend Class Language
    ''' <summary>
    ''' The Global prefix is needed because inside Language a plain Literals would name this nested
    ''' class, which cannot inherit from itself. With no members of its own, Language.Literals.X
    ''' reaches DralaZa's keys and, through them, ValmeZo's inherited texts.
    ''' </summary>
    Friend Class Literals
        Inherits Global.DralaZa.Literals
    End Class
End Class
