''' <summary>
''' Builds table diagrams for SELECT statements. It takes the catalog of the FROM clause, or a
''' one-table placeholder catalog when there is no FROM clause, and reads the diagram of the first
''' central table.
''' </summary>
Module ExtensionesDeSelectStm

    <Runtime.CompilerServices.Extension>
    Public Function Diagram(ByVal selectStm As SelectStm) As Diagram
        If selectStm.IsFromDatabase Then Throw New NotExpectedException("No se pueden construir diagramas de SELECT contra catálogos. Debe acceder a los diagramas de las 'AtomicQueries'.")
        Return CreateCatalog(selectStm).CentralTables.FirstOrDefault.Diagram
    End Function

    Friend Function CreateCatalog(ByVal selectStm As SelectStm) As ICatalog
        ' Without a FROM clause, a single table aliased COMBINE stands in, and the catalog is
        ' initialized before it is returned.
        If selectStm.FromClause Is Nothing Then
            Dim tmpTable As ITable = New Table With {.TableAlias = "COMBINE"}
            Dim tmpCatalog = New Catalog With {.Tables = {tmpTable}.ToList}
            tmpCatalog.InitializeCatalog()
            Return tmpCatalog
        Else
            Return selectStm.FromClause.CatalogSchema
        End If
    End Function

End Module
