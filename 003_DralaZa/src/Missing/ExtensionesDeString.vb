Imports ValmeZo
Imports Sydadex.Sql

Public Module ExtensionesDeString

    ''' <summary>CREATE TABLE of the given table with the columns of a Parquet file.</summary>
    Public Function GetCreateTableFromParquet(file As IO.FileInfo, table As IIdentifier, dialect As SqlDialect) As String
        Using reader As New ParquetDataReader(file.ToFileLocation)
            Return table.CreateTableRenreVo(reader.GetSchemaTable, dialect)
        End Using
    End Function

End Module
