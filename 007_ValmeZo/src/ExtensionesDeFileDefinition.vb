''' <summary>
''' Treats a file definition as a directory when it has no Location. AllCatalogs and AllReports use
''' this rule to keep only the non-directory entries from AllItems, and they return Nothing for a
''' null definition.
''' </summary>
Public Module ExtensionesDeFileDefinition

    <Runtime.CompilerServices.Extension>
    Public Function IsDirectory(file As IFileDefinition) As Boolean
        Return file.Location Is Nothing
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function AllCatalogs(catalogDefinition As ICatalogDefinition) As IEnumerable(Of ICatalogDefinition)
        If catalogDefinition Is Nothing Then Return Nothing

        Return catalogDefinition.AllItems.Where(Function(cat) Not cat.IsDirectory)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function AllReports(reportDefinition As IReportDefinition) As IEnumerable(Of IReportDefinition)
        If reportDefinition Is Nothing Then Return Nothing

        Return reportDefinition.AllItems.Where(Function(rep) Not rep.IsDirectory)
    End Function

End Module
