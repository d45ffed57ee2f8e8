' Exception types for failures while connecting, running verbs, opening reports, reading catalogs
' and saving configuration, all deriving from SydadexException. Most pass a localized message to
' the base constructor, with a path, file name or table name formatted in. OpeningReportException
' and ReadingCatalogException instead keep the object that failed. They override Message to build
' user-facing text themselves and override AdditionalInfo to serialize that object for
' diagnostics.
Imports Sydadex.Sql

Public Class DeleteRecentPetitionException
    Inherits SydadexException
    Public Sub New(messsage As String)
        MyBase.New(messsage)
    End Sub
End Class

Friend Class ExecutingVerbException
    Inherits SydadexException

    ''' <summary>
    ''' Friend, so only code in this assembly can raise it. The failing path is formatted into the
    ''' message and the cause is kept as the inner exception.
    ''' </summary>
    Public Sub New(path As String, innerException As Exception)
        MyBase.New(String.Format(Language.Literals.AProblemHasOccurredExecutingParameter, path), innerException, False)
    End Sub

End Class

Public Class FinishedWithErrorsException
    Inherits SydadexException

    Public Sub New()
        MyBase.New(Language.Literals.FinishedWithErrors)
    End Sub
End Class

Public Class OpeningReportException
    Inherits SydadexException
    Private ReadOnly ReportDefinition As ReportDefinition
    Public Sub New(def As ReportDefinition, ex As Exception)
        MyBase.New(ex, True)
        Me.ReportDefinition = def
    End Sub

    ''' <summary>
    ''' The text is fixed whatever the inner exception is; that exception's details stay reachable
    ''' through InnerException.
    ''' </summary>
    Public Overrides ReadOnly Property Message As String
        Get
            Return Language.Literals.AnUnexpectedProblemOccurredWhileTryingToOpenTheReport()
        End Get
    End Property

    Public Overrides ReadOnly Property AdditionalInfo As String
        Get
            Return Me.ReportDefinition.TrySydadexSerialize
        End Get
    End Property

End Class

Public Class ReadingCatalogException
    Inherits SydadexException

    Public Property CatalogLocation As FileLocation
    Public Property FileName As String

    Public Sub New(ex As Exception, catalogLocation As FileLocation, fileName$)
        MyBase.New(ex, False)
        ' The check guarantees a non-null CatalogLocation, which Message and AdditionalInfo rely
        ' on when they read it without a null test. The fileName argument is not checked.
        NotExpectedException.AssertNotNullReference(catalogLocation, NameOf(catalogLocation))
        Me.CatalogLocation = catalogLocation
        Me.FileName = fileName
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Dim inner = Me.InnerException
            Dim loc = Me.CatalogLocation.Localizator
            Dim s As New Text.StringBuilder
            ' Network failures report only the server part: the Uri's path and query are cut out
            ' of the location text. For example, a location whose path and query is /cat/x.xml
            ' loses that suffix, leaving the scheme and host.
            If TypeOf inner Is DownloadingException OrElse TypeOf inner Is System.Net.WebException Then
                Dim u = loc.TryToUri
                Dim webFile = loc.Replace(u?.PathAndQuery.EmptyIfNull, String.Empty)
                s.AppendLine(String.Format(Language.Literals.CouldNotOpenTheCatalogParameterBetweenQuotesOnTheServerParameter, Me.FileName, webFile).AddCrLf)
                s.AppendLine(Language.Literals.CheckTheInternetConnectionAndThatTheServerIsWorkingProperly)
            ElseIf TypeOf inner Is SydadexWebException Then
                Dim webK As SydadexWebException = inner
                ' Only statuses 500, 401 and 404 get tailored text; any other status falls back to
                ' the inner exception's own message.
                If webK.Response.StatusCode = Net.HttpStatusCode.InternalServerError Then
                    s.AppendLine(Language.Literals.CouldNotDownloadTheCatalogDueToAServerError)
                ElseIf webK.Response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                    s.AppendLine(Language.Literals.YouDoNotHavePermissionsToUseTheCatalog)
                ElseIf webK.Response.StatusCode = Net.HttpStatusCode.NotFound Then
                    s.AppendLine(String.Format(Language.Literals.CouldNotFindTheCatalogParameterOnTheServer.AddCrLf, Me.FileName.EntrecomillaSimple))
                    s.AppendLine(Language.Literals.PerhapsHasBeenMoverOrDeleted)
                Else
                    s.AppendLine(inner.Message)
                End If
            ElseIf TypeOf inner Is SydadexException Then
                s.AppendLine(String.Format(Language.Literals.CouldNotReadTheCatalogParameterBetweenQuotes.AddCrLf, loc))
                s.AppendLine(inner.Message)
            ElseIf TypeOf inner Is System.IO.FileNotFoundException Then
                s.AppendLine(String.Format(Language.Literals.CouldNotfindTheCatalogParameter.AddCrLf, loc.EntrecomillaDoble))
                s.AppendLine(Language.Literals.PerhapsHasBeenMoverOrDeleted)
            ElseIf TypeOf inner Is System.IO.IOException Then
                s.AppendLine(String.Format(Language.Literals.CouldNotOpenTheCatalogParameterBetweenQuotes, loc).AddCrLf)
                s.AppendLine(Language.Literals.PerhapsBeingUsedByAnotherProgram)
            Else
                ' Any other inner exception type, including none at all, is reported as a badly
                ' defined catalog.
                s.AppendLine(String.Format(Language.Literals.TheCatalogParameterBetweenParenthesesIsBadDefined, loc))
            End If
            Return s.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property AdditionalInfo As String
        Get
            Return Me.CatalogLocation.TrySydadexSerialize
        End Get
    End Property

End Class

Public Class SaveConfigException
    Inherits SydadexException
    Public Sub New(fi As IO.FileInfo, innerException As Exception)
        ' The null-conditional lets a null FileInfo through, and String.Format then inserts an
        ' empty string in place of the path.
        MyBase.New(String.Format(Language.Literals.UnexpectedProblemSavingParameterBetweenQuotes, fi?.FullName), innerException, False)
    End Sub
End Class

Public Class TableNotFoundException
    Inherits SydadexException
    Public Sub New(tableId As IIdentifier)
        ' tableId must be non-null. The message is the localized table-not-found text followed by
        ' the full name in parentheses and a period.
        MyBase.New(String.Format("{0} ({1}).", Language.Literals.TableNotFound, tableId.FullName))
    End Sub
End Class

Public Class UserAcceptedException
    Inherits SydadexException
    ''' <summary>
    ''' Carries another exception as its inner exception and passes no message of its own to the
    ''' base.
    ''' </summary>
    Public Sub New(ex As Exception)
        MyBase.New(ex, False)
    End Sub
End Class

Public Class UserCancelledException
    Inherits SydadexException

    Public Sub New()
        MyBase.New(Language.Literals.ActionCanceledByTheUser)
    End Sub

End Class
