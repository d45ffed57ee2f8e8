Imports Sydadex.Sql
Public Module ExtensionesDeCatalogDefinition

    ''' <summary>
    ''' Devuelve el esquema completo de Catálogos según la definición
    ''' </summary>
    ''' <param name="catDef">Definición del catálogo</param>
    <Runtime.CompilerServices.Extension>
    Public Function SydadexDeserializeCatalog(catDef As ICatalogDefinition) As ICommonCatalog
        Try
            ' A Nothing definition or location returns Nothing instead of throwing.
            Return catDef?.Location?.SydadexDeserialize(Of ICommonCatalog)
        Catch ex As Exception
            ' Any deserialization error is rethrown with the catalog location and file name
            ' attached.
            Throw New ReadingCatalogException(ex, catDef.Location, catDef.FileName)
        End Try
    End Function

    ''' <summary>
    ''' Devuelve el esquema completo de Catálogos según la definición
    ''' </summary>
    ''' <param name="catDef">Definición del catálogo</param>
    <Runtime.CompilerServices.Extension>
    Public Function TrySydadexDeserializeCatalog(catDef As ICatalogDefinition) As ICommonCatalog
        ' Variant that does not throw; Nothing is passed as the fallback.
        Return [Try](Function() SydadexDeserializeCatalog(catDef), Nothing)
    End Function

End Module
