' Reloads a loader's catalog while keeping its connection mode, custom connection and selected
' language, and puts the previous catalog back if loading throws. The conditional variant rereads
' the catalog string and, when that string or the catalog's user differs from the loader's user,
' queues a full reload through SessionInformation instead of reloading at once. If the read fails,
' it restores the previous catalog and string.
Imports Sydadex.Sql

''' <summary>
''' Provee extensiones para Catálogos
''' </summary>
Public Module ExtensionesDeCatalogLoader

    <Runtime.CompilerServices.Extension>
    Public Function ReloadCatalog(loader As ICatalogLoader) As Boolean
        Dim done = False
        ' A catalog must already be loaded, because its settings are read here without a null
        ' check.
        Dim prevcatalog = loader.Catalog
        Dim mode = prevcatalog.ConnectionMode
        Dim cnn = prevcatalog.CustomConnection
        Dim lang = prevcatalog.GetSelectedLanguage
        loader.OnReloadStart()
        loader.Catalog = Nothing

        Try
            loader.PerformLoadTask()
            done = True

        Catch ex As Exception
            loader.Catalog = prevcatalog
        End Try

        ' The captured settings are copied to the new catalog only after a successful load, before
        ' listeners are notified of the update.
        If done Then
            loader.Catalog.ConnectionMode = mode
            loader.Catalog.CustomConnection = cnn
            loader.Catalog.SetSelectedLanguage(lang)
            loader.OnCatalogUpdated()

        End If

        loader.OnReloadFinished()
        Return done
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub ReloadCatalogIfNeeded(loader As ICatalogLoader)
        Dim lastString = loader.CatalogString
        Dim lastcat = loader.Catalog
        Try
            loader.ReadCatalogString()

            If lastString <> loader.CatalogString OrElse lastcat?.User?.Username <> loader.UserCatalog Then
                SessionInformation.Add("Recargar catálogo", Sub() loader.ReloadCatalog())
            End If

        Catch ex As Exception
            loader.Catalog = lastcat
            loader.CatalogString = lastString
            loader.OnReloadIfNeededError()
        End Try

    End Sub

End Module
