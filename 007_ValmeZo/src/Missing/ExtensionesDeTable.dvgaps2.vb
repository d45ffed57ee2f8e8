Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Partial Public Module ExtensionesDeTable

    ''' <summary>"Alias (full name)" of a table of a query: the form of CatalogExtensions, beside the identifier's.</summary>
    <Extension>
    Public Function AliasWithFullName(tabla As ITable) As String
        Return CatalogExtensions.AliasWithFullName(tabla)
    End Function

End Module
