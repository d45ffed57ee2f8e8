Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Members marked JsonEncrypted as the program writes and reads them: an ETL environment's connection saved to its
''' environment file and read back from it.
''' </summary>
Public Class JsonEncryptedTests

    <Fact>
    Public Sub SaveEnvironment_WritesTheConnectionsPasswordEncryptedAndReadsItBack()
        Dim dir = Directory.CreateTempSubdirectory("jsonenc").ToDirectoryLocation
        Dim pg As New DataSourcePostgreSql With {.Name = "pg", .Host = "127.0.0.1", .Database = "db", .Username = "u", .Password = "s3cret-pw"}

        EtlConfig.SaveEnvironment(dir, New EtlEnvironment With {.Name = "prod", .Connections = New List(Of IDataSource) From {pg}})

        Dim file = EtlConfig.EnvironmentFile(dir, "prod")
        Assert.DoesNotContain("s3cret-pw", file.ReadAllText)
        Dim read = DirectCast(file.JsonDeserializeEtlEnvironment.Connections.Single, DataSourcePostgreSql)
        Assert.Equal("s3cret-pw", read.Password)
    End Sub

End Class
