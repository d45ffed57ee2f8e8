' Builds a catalog from a Cube, with one table per atomic query and one business item per cube
' item.
Imports Sydadex.Sql

Partial Public Class CubeCatalog

    Public Sub New(cube As Cube)
        DefaultFilterTypeForColumns = FilterType.Normal
        ConnectionMode = ConnectionMode.Default
        FullJoinQuery = cube.FullJoinQuery
        Name = cube.SourceCatalog.Name
        DataSource = cube.Connection

        Tables = cube.AtomicQueries.Select(Function(aq) New CubeTable(cube, aq) With {.Catalog = Me}).Cast(Of ITable).ToList
        ' Runs after Tables and FullJoinQuery are set, because each CubeBusinessItem reads both
        ' from this catalog.
        Items = cube.CubeItems.Select(Function(cubeItem As ICubeItem) New CubeBusinessItem(Me, cubeItem)).ToList
        InitializeCatalog()
    End Sub

End Class
