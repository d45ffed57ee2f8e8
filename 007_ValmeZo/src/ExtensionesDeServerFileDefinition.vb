' Populates catalog and report definition trees from a directory. Reflection locates constructors
' on the concrete definition type, so each child is built as the same type as its parent.
' Subdirectories become nested definitions, and data files at the top level become leaf
' definitions. The finished list replaces Items.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports System.Reflection

Public Module ExtensionesDeServerFileDefinition

    <Extension> Public Sub BuildItems(catalogDefinition As ICatalogDefinition, dir As IDirectoryLocation)

        ' Los items de un catalogo son:
        ' * Los subdirectorios que contengan otros items
        ' * Los archivos de catalogo que haya en el directorio

        Dim constructor As ConstructorInfo = catalogDefinition.GetType.GetConstructor({GetType(IDirectoryLocation)})
        ' GetConstructor only finds public instance constructors, so the concrete type must
        ' declare public constructors taking IDirectoryLocation and FileLocation; otherwise Invoke
        ' is called on Nothing.
        Dim constructorForMetadata As ConstructorInfo = catalogDefinition.GetType.GetConstructor({GetType(FileLocation)})
        Dim result As New List(Of ICatalogDefinition)
        For Each subDir As IDirectoryLocation In dir.GetDirectories()
            Dim subCatalog As ICatalogDefinition = constructor.Invoke({subDir})
            ' A subdirectory is kept only when its constructed definition has at least one item,
            ' so empty folders are dropped.
            If subCatalog.Items.EmptyIfNull.Count <> 0 Then result.Add(subCatalog)
        Next
        For Each metadata As FileLocation In dir.GetFilesTopDirectory(FileExtensions.metadata)
            ' Only files in this directory itself are taken; deeper files are reached through the
            ' subdirectory definitions. Subdirectories come first in Items, followed by files.
            result.Add(constructorForMetadata.Invoke({metadata}))
        Next

        catalogDefinition.Items = result

    End Sub

    <Extension> Public Sub BuildItems(reportDefinition As IReportDefinition, dir As IDirectoryLocation)
        ' Los items de un ReportContainer son:
        ' * Los subdirectorios que contengan otros items
        ' * Los archivos de reporte que haya en el directorio
        Dim constructor As ConstructorInfo = reportDefinition.GetType.GetConstructor({GetType(IDirectoryLocation)})
        Dim constructorForReportFiles As ConstructorInfo = reportDefinition.GetType.GetConstructor({GetType(FileLocation)})
        Dim result As New List(Of IReportDefinition)
        For Each subDir As IDirectoryLocation In dir.GetDirectories()
            Dim subreport As IReportDefinition = constructor.Invoke({subDir})
            ' Same rule as for catalogs: a subdirectory with no items is omitted.
            If subreport.Items.EmptyIfNull.Count <> 0 Then result.Add(subreport)
        Next
        For Each rep As FileLocation In dir.GetFilesTopDirectory(FileExtensions.rep)
            result.Add(constructorForReportFiles.Invoke({rep}))
        Next

        reportDefinition.Items = result

    End Sub

    <Extension> Public Function Localizator(def As IFileDefinition) As String
        Return def?.Location?.Localizator
    End Function

End Module
