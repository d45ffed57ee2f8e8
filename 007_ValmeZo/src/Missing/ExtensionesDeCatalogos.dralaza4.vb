Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeCatalogosDiagramas

    ''' <summary>
    ''' The diagrams of the catalog: the diagram of each central table (a table that no other
    ''' table reaches), the one a query on that table reads, as ExtensionesDeSelectStm.Diagram
    ''' takes it. InitializeCatalog gives each table its diagram.
    ''' </summary>
    <Extension> Public Function Diagrams(cat As ICatalog) As IEnumerable(Of IDiagram)
        Return cat.CentralTables.Select(Function(t) t.Diagram).Where(Function(d) d IsNot Nothing).ToList
    End Function

End Module
