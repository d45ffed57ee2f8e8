''' <summary>
''' Finds help for functions, views, actions and assemblies by matching names against two URI lists
''' from CommonResources, the help sitemap and the T-SQL function list, and keeps two page lists
''' filled on first access. The URI lookups strip $, filter on whether a URI is a directory or a
''' page, compare names with EsEquivalente and pass the matches to SingleIfOnlyOne. The page lists
''' are cached in shared fields. The documentation list is loaded again on any access that finds it
''' empty.
''' </summary>
Public MustInherit Class Help
    Implements Sydadex.Sql.IStatic
    Private Shared _AllPages As List(Of GithubDocumentationPage)
    Private Shared _AllHelpPages As List(Of HelpPage)


    Public Shared ReadOnly Property HelpUris As IEnumerable(Of Uri)
        Get
            ' Rebuilt from the resource list on every read, so each lookup converts the whole
            ' sitemap again.
            Return CommonResources.HelpSitemap.Select(Function(s) s.ToUri).ToList()
        End Get
    End Property

    Public Shared ReadOnly Property TSqlFunctions As IEnumerable(Of Uri)
        Get
            Return CommonResources.TSqlFunctions.Select(Function(s) s.TryToUri).ToList()
        End Get
    End Property

    Public Shared Function GetHelpUri(name As String) As Uri
        ' $ is removed before matching, so $TRIM is looked up as TRIM.
        name = name.Replace("$", "")
        Dim res = HelpUris.
            Where(
                Function(u)
                    Return Not u.IsDirectoryUri AndAlso u.GetFileNameWithoutExtension.EsEquivalente(name)
                End Function
                ).SingleIfOnlyOne
        Return res
    End Function

    Public Shared Function GetMicrosoftHelpUri(name As String) As Uri
        ' T-SQL reference pages end in -transact-sql, so LEN is matched against the file name
        ' LEN-transact-sql.
        Dim tsqlName = $"{name}-transact-sql".NoTranslate
        Dim res As Uri = TSqlFunctions.
            Where(
                Function(u)
                    Return Not u.IsDirectoryUri AndAlso u.GetFileNameWithoutExtension.EsEquivalente(tsqlName)
                End Function
                ).SingleIfOnlyOne()
        Return res
    End Function

    Public Shared Function GetHelpPage(name As String) As HelpPage
        ' Unlike the URI lookups, the first equivalent page wins; functions are added before views
        ' and actions, so a shared name resolves to the function.
        Return AllHelpPages.FirstOrDefault(Function(hp) hp.Name.EsEquivalente(name))
    End Function

    Public Shared Function GetDirectoryHelpUri(name As String) As Uri
        name = name.Replace("$", "")
        Dim res = HelpUris.
            Where(
                Function(u)
                    ' Matches directory URIs by their directory name, as GetHelpUri matches pages
                    ' by file name.
                    Return u.IsDirectoryUri AndAlso u.GetDirectoryName.EsEquivalente(name)
                End Function
                ).SingleIfOnlyOne
        Return res
    End Function

    Public Shared Function GetAssemblyUri(assemblyName As String) As Uri
        ' Only assemblies whose name starts with "Sydadex" have help, so any other name gives
        ' Nothing.
        If Not assemblyName.StartsWith("Sydadex") Then Return Nothing
        assemblyName = assemblyName.Substring(5).Supress("32")
        Return GetDirectoryHelpUri(assemblyName)
    End Function


    Public Shared Function RenreVoFunctionsUri() As Uri
        Return GetDirectoryHelpUri("functions")
    End Function




    Public Shared ReadOnly Property AllGithubDocumentationPages As List(Of GithubDocumentationPage)
        Get
            ' The list is reloaded whenever it is Nothing or empty, so a failed or empty load is
            ' retried on the next access.
            If _AllPages Is Nothing OrElse _AllPages.IsEmpty Then
                Dim fSydadex = New FilesSydadexView() With {.Location = Uris.RenreVoGithubDocumentation.ToString,
                                                        .AllDirectories = True, .Pattern = "*.md"}
                ' Any exception while reading the documentation location becomes Nothing, which
                ' EmptyIfNull turns into an empty list instead of an error.
                Dim table = [Try](Function() fSydadex.Table(New Sydadex.Sql.TranspileContext), Nothing)
                _AllPages = (table?.DataRows()).EmptyIfNull().Select(Function(r) New GithubDocumentationPage(r)).ToList
            End If
            Return _AllPages
        End Get
    End Property

    Public Shared ReadOnly Property AllHelpPages As List(Of HelpPage)
        Get
            ' Built once, in a fixed order: known functions uppercased, then views, then engine
            ' actions that have an SDL name, sorted by that name. An empty result is kept, unlike
            ' the documentation list.
            If _AllHelpPages Is Nothing Then
                _AllHelpPages = New List(Of HelpPage)
                _AllHelpPages.AddRange(
                    Sydadex.Sql.Language.KnownFunctions.
                    Select(Function(item) New HelpPage(HelpType.Function, item.ToUpper())))
                _AllHelpPages.AddRange(
                    Sydadex.Sql.Language.SydadexViews.
                    Select(Function(item) New HelpPage(HelpType.SydadexView, item)))
                _AllHelpPages.AddRange(
                    Sydadex.Sql.ExtensionesDeType.ConcreteTypes(GetType(EngineAction)).
                    Where(Function(item) item.HasSdl()).
                    OrderBy(Function(item) item.SdlName).
                    Select(Function(item) New HelpPage(HelpType.Action, item.SdlName)))

            End If
            Return _AllHelpPages
        End Get
    End Property

End Class
