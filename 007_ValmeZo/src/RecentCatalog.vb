' Keeps the persisted list of recently used catalogs in Files.RecentCatalogs. Each shared method
' reloads the list from that file, changes entries, and writes the whole list back with
' CreateOrUpdate. An entry pairs a location with a catalog GUID and a preferred language. The
' language lookups read that stored preference, and LoadPreferedCatalogLanguages passes each
' stored preference to SetSelectedCatalogLanguage.
Imports Sydadex.Sql

Public Class RecentCatalog
    Inherits RecentFile
    Implements IRecentCatalog
    Public Shared Function RecentlyUsedCatalogs() As RecentFileCollection(Of RecentCatalog)
        ' A Nothing result is treated as empty, and entries without a Location are dropped. The
        ' constructor adds each entry, so entries are ordered pinned first, then newest first.
        Return New RecentFileCollection(Of RecentCatalog)(Files.RecentCatalogs.TryCronoDeserialize(Of IEnumerable(Of RecentCatalog))().EmptyIfNull.Where(Function(cat) cat.Location IsNot Nothing))
    End Function

    Public Shared Sub UpdateRecentCatalog(catalogDefinition As CatalogDefinition, catalogGuid As String)
        UpdateRecentCatalog(catalogDefinition.Location, catalogGuid)
    End Sub

    Public Shared Sub UpdateRecentCatalog(location As FileLocation, catalogGuid As String)
        With RecentlyUsedCatalogs()
            ' Passing False skips the shell recent-documents call. FindRecentFile creates and adds
            ' an entry when no location matches, so this call always yields an entry to update.
            Dim rf = .FindRecentFile(location, False)
            ' An empty GUID keeps whatever GUID the entry already had.
            If Not catalogGuid.IsNullOrEmpty Then rf.CatalogGuid = catalogGuid
            rf.Date = Date.Now
            ' The entire reloaded list is serialized, so entries dropped on load are not written
            ' back.
            Files.RecentCatalogs.CreateOrUpdate(.CronoSerialize)
        End With
    End Sub

    Public Shared Sub ChangeCatalogPreferredLanguage(cat As ICommonCatalog, lang As Languages)
        With RecentlyUsedCatalogs()
            ' When cat or its Guid is Nothing, no entry matches, yet the file is still rewritten.
            For Each c In .Where(Function(rc) cat?.Guid IsNot Nothing AndAlso cat.Guid.EsIgualA(rc.CatalogGuid))
                c.PreferredLanguage = lang
            Next
            Files.RecentCatalogs.CreateOrUpdate(.CronoSerialize)
        End With
    End Sub

    Public Shared Function GetCatalogPreferredLanguage(cat As ICommonCatalog) As Languages
        ' Only entries with a GUID and a non-default preference are considered. When none match,
        ' FirstOrDefault yields the default value of Languages.
        Dim lang = RecentlyUsedCatalogs().Where(Function(c) Not c.CatalogGuid.IsNullOrEmpty AndAlso Not c.PreferredLanguage.IsDefaultLanguage AndAlso c.CatalogGuid.EsIgualA(cat.Guid)).Select(Function(c) c.PreferredLanguage).FirstOrDefault
        ' A default-language preference resolves to the concrete system language. A stored
        ' preference is kept only if the catalog still lists it; otherwise the catalog's default
        ' language is used.
        Return If(
            lang.IsDefaultLanguage,
            lang.ConcreteSystemLanguage(),
            If(cat.TodosLosIdiomasDelCatalogo().Contains(lang), lang, cat.DefaultLanguage)
        )
    End Function

    Public Shared Sub LoadPreferedCatalogLanguages()
        For Each r In RecentlyUsedCatalogs()
            If r.CatalogGuid.IsNotNullOrEmpty AndAlso Not r.PreferredLanguage.IsDefaultLanguage Then
                SetSelectedCatalogLanguage(r.CatalogGuid, r.PreferredLanguage)
            End If
        Next
    End Sub

    Public Property CatalogGuid As String Implements IRecentCatalog.CatalogGuid
    Public Property PreferredLanguage As Languages Implements IRecentCatalog.PreferredLanguage
    Public ReadOnly Property EsCatalogoRemoto As Boolean
        Get
            ' Any location that is not a FileInfoLocation counts as remote here, which differs
            ' from the base IsRemote test based on IsLocal.
            Return TypeOf Location IsNot FileInfoLocation
        End Get
    End Property

    Protected Overrides Function ObjetoReciente() As Object
        ' Because this throws, ObtenerObjetoReciente on a catalog entry ends in
        ' NotImplementedException once its pre-check passes.
        Throw New NotImplementedException
    End Function
End Class
