' Checks the connection strings two SQL Server datasource kinds build from their properties, and
' where a file datasource puts its download.
Imports System.IO
Imports Sydadex.Sql

Public Class ConnectionTests

    <Fact>
    Public Sub SqlServerDatasource_UsesWindowsLoginUnlessAUserIsGiven()
        Dim ds As New DatasourceSqlServer With {.Server = "srv\SQL2019", .DatabaseName = "Ventas"}
        Assert.Equal("Data Source=srv\SQL2019;Initial Catalog=Ventas;Integrated Security=True;Encrypt=True", ds.ConnectionString)
        ds.Username = "etl"
        ds.Password = "p;w"
        ' Once a user is set, integrated login turns off, and a password holding a semicolon is
        ' double-quoted so it cannot end the key.
        Assert.Equal("Data Source=srv\SQL2019;Initial Catalog=Ventas;Integrated Security=False;User ID=etl;Password=""p;w"";Encrypt=True", ds.ConnectionString)
    End Sub

    <Fact>
    Public Sub SqlServerFileDatasource_AttachesTheDownloadedFile()
        Dim ds As New DatasourceSqlServerFile With {.Server = "(localdb)\v", .Download = "http://127.0.0.1/files/demo.mdf", .DownloadDirectory = "{TEMP}"}
        Dim expected = Path.Combine(Path.GetTempPath, "demo.mdf")
        ' The {TEMP} placeholder resolves to the system temp path, joined with the file name taken
        ' from the download URL.
        Assert.Equal(New FileInfo(expected).FullName, ds.AttachFile.FullName)
        Assert.Contains($"AttachDbFilename={ds.AttachFile.FullName}", ds.ConnectionString)
        Dim relative As New DatasourceSqlServerFile With {.Download = "files/demo.mdf"}
        Assert.Throws(Of QueryException)(Function() relative.DownloadUri)
    End Sub

End Class
