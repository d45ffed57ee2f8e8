' Extension methods turn an ISpecialTableMappings into SQL and compare it with a live data source.
' ConfiguredColumns filters the column definitions, and both the table script and the
' missing-column check build on that list, using TableIdentifier for the table name.
Imports Sydadex.Sql
Imports System.Text

Public Module ExtensionesDeSpecialTableMappings

    <Runtime.CompilerServices.Extension>
    Public Function ConfiguredColumns(mappings As ISpecialTableMappings) As List(Of (ColumnName As String, ColumnType As String))
        ' Definitions with a null or empty name are dropped, so blank slots never reach the script
        ' or the check.
        Return mappings.ColumnsDefinitions().Where(Function(c) Not c.Item1.IsNullOrEmpty()).ToList()
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TableIdentifier(mappings As ISpecialTableMappings) As IIdentifier

        ' Without a schema only the table name is used; otherwise schema and table are joined by a
        ' dot, each passed through EncorchetaSiToca.
        If mappings.SchemaName.IsNullOrEmpty() Then
            Return mappings.TableName.EncorchetaSiToca().ToIdentifier()
        Else
            Return $"{mappings.SchemaName.EncorchetaSiToca()}.{mappings.TableName.EncorchetaSiToca()}".ToIdentifier()
        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CreateOrAlterTableSql(mappings As ISpecialTableMappings) As String

        Dim cols = mappings.ConfiguredColumns()
        Dim columnas = cols.Select(Function(c) $"{c.ColumnName.EncorchetaSiToca()} {c.ColumnType}")

        Dim sb As New StringBuilder()

        ' The schema statement comes first so the qualified table name below can resolve.
        If (Not mappings.SchemaName.IsNullOrEmpty()) Then
            sb.AppendLine($"CREATE SCHEMA IF NOT EXISTS {mappings.SchemaName.EncorchetaSiToca()}")
            sb.AppendLine()
        End If

        sb.AppendLine($"CREATE OR ALTER TABLE {mappings.TableIdentifier().FullName}(")
        sb.AppendLine(columnas.JoinCommaLines().Tabulado())
        sb.AppendLine(")")

        Return sb.ToString()

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetMissingColumns(mappings As ISpecialTableMappings, ds As IDataSource) As List(Of String)

        Dim ti = ds.GetTableInfo(mappings.TableIdentifier(), Nothing)
        ' Nothing means no table info was returned, which differs from an empty list meaning
        ' nothing is missing.
        If ti Is Nothing Then Return Nothing

        ' Names compare case-insensitively, so Id and ID count as the same column.
        Dim existentesEnBD As HashSet(Of String) = ti.Columns.Select(Function(c) c.Name).ToHashSet(StringComparer.OrdinalIgnoreCase)

        Dim colsFaltantesEnBD = mappings.ConfiguredColumns().Where(Function(c) Not existentesEnBD.Contains(c.ColumnName))
        Dim nombresColsFaltantesEnBD = colsFaltantesEnBD.Select(Function(c) c.ColumnName).ToList()

        Return nombresColsFaltantesEnBD

    End Function

End Module
