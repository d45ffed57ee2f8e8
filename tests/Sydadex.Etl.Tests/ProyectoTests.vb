Imports System.IO
Imports ValmeZo

Public Class ProyectoTests

    Private Shared Function NewFolder() As DirectoryInfo
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & Guid.NewGuid.ToString("N")))
    End Function

    Private Shared Sub WriteScript(dir As DirectoryInfo, relativePath As String, code As String)
        Dim fi As New FileInfo(Path.Combine(dir.FullName, relativePath))
        fi.Directory.Create()
        File.WriteAllText(fi.FullName, code)
    End Sub

    <Fact>
    Public Sub CreateProject_WritesSettingsAndTheDefaultScripts()
        Dim dir = NewFolder()

        Proyecto.CreateProject(dir, Nothing, False)

        Assert.True(dir.EtlProjectFile.Exists)
        Assert.True(File.Exists(Path.Combine(dir.FullName, ".sydadex", "config.jsonc")))
        Assert.Equal(EtlResources.DefaultInit, File.ReadAllText(Path.Combine(dir.FullName, "Procedures", "Initialization.sql")))
        Assert.True(File.Exists(Path.Combine(dir.FullName, "Procedures", "Strategies.sql")))
        Assert.True(Directory.Exists(Path.Combine(dir.FullName, "Jobs")))
    End Sub

    <Fact>
    Public Sub Read_IndexesFilesAndKeepsTheEnvironmentConnection()
        Dim dir = NewFolder()
        Dim connection As New DatasourceSqlServer With {.Name = "dev", .Server = "localhost", .DatabaseName = "etl"}
        Proyecto.CreateProject(dir, connection, False)
        WriteScript(dir, "Models/dbo.Customers.sql", "CREATE TABLE dbo.Customers (Id INT)")

        Dim project = Proyecto.Read(dir)

        Assert.Contains(project.SydadexFiles, Function(f) f.FileInfo.Name = "dbo.Customers.sql")
        Dim read = Assert.IsType(Of DatasourceSqlServer)(Assert.Single(project.Connections))
        Assert.Equal("etl", read.DatabaseName)
        Assert.Equal("Default", project.Environment.Name)
    End Sub

    <Fact>
    Public Sub FindStatements_ByKindAndName()
        Dim dir = NewFolder()
        Proyecto.CreateProject(dir, Nothing, False)
        WriteScript(dir, "Models/dbo.Customers.sql", "CREATE TABLE dbo.Customers (Id INT)")
        WriteScript(dir, "Models/dbo.VCustomers.sql", "CREATE VIEW dbo.VCustomers AS SELECT Id FROM dbo.Customers")

        Dim project = Proyecto.Read(dir)

        Assert.IsType(Of TableStatementInfo)(project.FindTableOrViewByName("dbo.Customers"))
        Assert.IsType(Of ViewStatementInfo)(project.FindStatementByName("dbo.VCustomers"))
        Assert.Null(project.BuscarProcedimiento("dbo.Customers"))
    End Sub

End Class
