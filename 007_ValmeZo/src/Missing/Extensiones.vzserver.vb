Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeString

    ''' <summary>
    ''' The text encrypted (the default key for Nothing); Nothing when it can't be (TryDecrypt's counterpart).
    ''' </summary>
    <Extension>
    Public Function TryEncrypt(text As String, Optional password As String = Nothing) As String
        Return [Try](Function() text.Encrypt(password), Nothing)
    End Function

End Module

Partial Public Module ExtensionesDeDirectoryLocation

    ''' <summary>
    ''' Whether the directory is a location on a server, reached through its address (UriLocation).
    ''' </summary>
    <Extension>
    Public Function IsUriLocation(dir As IDirectoryLocation) As Boolean
        Return TypeOf dir Is UriLocation
    End Function

End Module

Partial Public Module ExtensionesDeFileDefinition

    ''' <summary>
    ''' Every definition under this one (its items and theirs), as ApiResource.AllItems.
    ''' </summary>
    <Extension>
    Public Function AllItems(catalogDefinition As ICatalogDefinition) As IEnumerable(Of ICatalogDefinition)
        Return catalogDefinition.Items.AllRecursive(Function(i) i.Items)
    End Function

    <Extension>
    Public Function AllItems(reportDefinition As IReportDefinition) As IEnumerable(Of IReportDefinition)
        Return reportDefinition.Items.AllRecursive(Function(i) i.Items)
    End Function

End Module
