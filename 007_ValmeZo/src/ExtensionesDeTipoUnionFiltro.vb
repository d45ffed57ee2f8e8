' Joins filter conditions into one text and starts each joining keyword from TiposUnionFiltros on
' a new line.
Imports Sydadex.Sql

Public Module ExtensionesDeTipoUnionFiltro

    <Runtime.CompilerServices.Extension>
    Public Function ConcatFilters(tipoFiltro As TiposUnionFiltros, predicates As IEnumerable(Of PredicateBase)) As String
        Return ConcatFilters(tipoFiltro, predicates.Select(Function(p) p.RenreVoWithParentesisIfNeeded))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ConcatFilters(filterUnionType As TiposUnionFiltros, filters As IEnumerable(Of String)) As String
        ' The enum member's name is the keyword text; e.g. filters a and b with a member named AND
        ' give a, a new line, then AND b.
        Return String.Join($"{vbNewLine}{filterUnionType.ToString} ", filters)
    End Function
End Module
