' Tests the ETL project type on new folders in the temp directory. It covers creating the settings
' and default scripts, reading a folder back (including one that has no project yet), finding
' statements by kind and name, transpiling to each data source's dialect with a validity check,
' and reading encrypted SQL files through the project's password manager. Each test writes its
' scripts before calling Proyecto.Read, because that read is what indexes the files.
Imports System.IO
Imports ValmeZo

Public Class ProyectoTests

    Private Shared Function NewFolder() As DirectoryInfo
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "etl-" & System.Guid.NewGuid.ToString("N")))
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
        ' Both sides go through ReplaceLineEndings and Trim, so CRLF against LF and surrounding
        ' whitespace don't matter; only the script text is compared.
        Assert.Equal(EtlResources.DefaultInit.ReplaceLineEndings.Trim, File.ReadAllText(Path.Combine(dir.FullName, "Procedures", "Initialization.sql")).ReplaceLineEndings.Trim)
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
        ' Single asserts that the read project holds exactly the one connection passed to
        ' CreateProject. The type check shows its SQL Server type came back from the settings.
        Dim read = Assert.IsType(Of DatasourceSqlServer)(Assert.Single(project.Connections))
        Assert.Equal("etl", read.DatabaseName)
        ' The environment is expected to be named Default rather than after the connection's name
        ' dev.
        Assert.Equal("Default", project.Environment.Name)
    End Sub

    <Fact>
    Public Sub Read_OfAFolderWithoutProject_MakesTheDemoProjectThere()
        Dim dir = NewFolder()

        ' CreateProject is not called here. Reading the empty folder is expected to create the
        ' project file, the default scripts and a SQL Server connection.
        Dim project = Proyecto.Read(dir)

        Assert.True(dir.EtlProjectFile.Exists)
        Assert.Contains(project.SydadexFiles, Function(f) f.FileInfo.Name = "Strategies.sql")
        Assert.IsType(Of DatasourceSqlServer)(Assert.Single(project.Connections))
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
        ' The name belongs to a table, so the procedure lookup returns Nothing instead of matching
        ' other statement kinds.
        Assert.Null(project.BuscarProcedimiento("dbo.Customers"))
    End Sub

    <Fact>
    Public Sub Transpile_WritesAProjectFileInTheDialectOfTheDataSource()
        Dim dir = NewFolder()
        Proyecto.CreateProject(dir, Nothing, False)
        WriteScript(dir, "Models/TopCustomers.sql", "SELECT TOP 5 Id FROM dbo.Customers")
        Dim project = Proyecto.Read(dir)
        ' The code is loaded through the indexed file entry, which also shows that Read picked the
        ' file up.
        Dim code = File.ReadAllText(project.SydadexFiles.Single(Function(f) f.FileInfo.Name = "TopCustomers.sql").FileInfo.FullName)

        ' The source text and project are the same and only the data source changes. TOP 5 should
        ' stay for SQL Server and become LIMIT 5 for PostgreSQL. Neither source is connected to.
        Dim tsql = String.Join(vbLf, project.Transpile(code, False, New DatasourceSqlServer With {.Server = "localhost"}))
        Dim pgsql = String.Join(vbLf, project.Transpile(code, False, New DataSourcePostgreSql With {.Host = "localhost"}))

        Assert.Contains("TOP 5", tsql, StringComparison.OrdinalIgnoreCase)
        Assert.Contains("LIMIT 5", pgsql, StringComparison.OrdinalIgnoreCase)
        Assert.True(project.EsCodigoRenreVoValido(code))
        ' A SELECT with no column list and no table must fail the check.
        Assert.False(project.EsCodigoRenreVoValido("SELECT FROM WHERE"))
    End Sub

    <Fact>
    Public Sub ReadSqlFile_DecryptsWithThePasswordKeptInTheProjectsSecret()
        Dim dir = NewFolder()
        Dim project = Proyecto.CreateProject(dir, Nothing, False)
        Const code = "CREATE TABLE dbo.Salaries (Id INT)"
        ' One file is encrypted with a password and one with Nothing, both under Models of the
        ' same project.
        WriteScript(dir, "Models/dbo.Salaries.sql", code.EncryptWithYamlHeader("s3cret"))
        WriteScript(dir, "Models/dbo.Open.sql", code.EncryptWithYamlHeader(Nothing))
        Dim secretFile = New FileInfo(Path.Combine(dir.FullName, "Models", "dbo.Salaries.sql")).ToFileLocation

        ' Without the password kept for the file, the text cannot be read.
        Assert.Null(project.ReadSqlFile(secretFile))
        ' Stores the password under the file's location, so later reads of that location can
        ' decrypt it.
        project.PasswordManager.AddOrUpdatePassword(secretFile, "s3cret")
        Assert.Equal(code, project.ReadSqlFile(secretFile))
        ' A later project object reads the password back from the project's secret file.
        Assert.Equal(code, Proyecto.Read(dir).ReadSqlFile(secretFile))
        ' Text encrypted without a password needs none.
        Assert.Equal(code, project.ReadSqlFile(New FileInfo(Path.Combine(dir.FullName, "Models", "dbo.Open.sql")).ToFileLocation))
    End Sub

End Class
