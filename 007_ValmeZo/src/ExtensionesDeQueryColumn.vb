' Helpers over query columns, plus a way to run a Query through its catalog. Its catalog must be
' an ICommonCatalog, and it runs the SQL text given by RenreVo.
Imports System.Runtime.CompilerServices
Imports System.Data
Imports Sydadex.Sql

Public Module ExtensionesDeQueryColumn

    <Extension> Public Sub ForgetAutomaticColumnsNames(columns As IEnumerable(Of QueryColumn))
        columns.ForEach(Sub(col) col.ForgetNombreAutomatico)
    End Sub

    <Extension> Public Sub CalculateAliases(columns As IEnumerable(Of QueryColumn))
        For Each col In columns
            Dim identity = col.FieldName
        Next
    End Sub

    <Extension> Public Function ExecuteQuery(query As Query) As DataTable
        Dim catalog = CType(query.Catalog, ICommonCatalog)
        ' A query that has no catalog cannot be run, so this throws.
        If catalog Is Nothing Then Throw New NotExpectedException
        Dim sql = query.RenreVo
        Return catalog.ExecuteQuery(sql)

    End Function

End Module
