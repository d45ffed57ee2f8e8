' Builds a cube's SQL Server database and loads it, and exports a database to a file.
' CreateCubeDataBaseAction runs three steps in order: create the database, create the cube's
' schema, then CreateCubeDataBaseTablesAction, which runs one CreateCubeDataBaseTableAction per
' atomic query of the cube. Each table action either reads the query's rows through a select and
' bulk-loads them into a truncated table, or builds a bulk insert from the source catalog that
' drops and recreates the table. CreateTableIfNotExistsAction runs the CREATE TABLE built from a
' reader's schema, and ExportDataSetAction reads the filtered tables of a connection into one
' DataSet and saves it.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO
Imports System.Text

' Moved from CreateMergeViewAction.vb, which now holds CreateMergeViewAction alone (built): older copies of 007 Cube.vb's
' CreateCubeDataBase(Table(s))Action and 007 ExportDataSetAction, and CreateTableIfNotExistsAction. The file stays out.

Public Class CreateCubeDataBaseAction
    Inherits EngineAction


    ''' <summary>
    ''' The sub-actions are built once in the constructor, so the instances that Invoke runs are the
    ''' same ones that CreateActions lists.
    ''' </summary>
    Private ReadOnly DataBaseAction As CreateIfNotExistsAction
    Private ReadOnly SchemaAction As CreateIfNotExistsAction
    Private ReadOnly TablesAction As CreateCubeDataBaseTablesAction
    Private ReadOnly Cube As Cube


    Public Sub New(cube As Cube)

        Me.Cube = cube

        ' CType throws an InvalidCastException when the cube's connection is not a
        ' DatasourceSqlServer; its DatabaseName names the database to create.
        Dim ds = CType(Me.Cube.Connection, Common.DatasourceSqlServer)
        DataBaseAction = New CreateIfNotExistsAction(DataBaseObjectTypes.DATABASE, ds.DatabaseName)
        SchemaAction = New CreateIfNotExistsAction(DataBaseObjectTypes.SCHEMA, cube.DataBaseSchema)
        TablesAction = New CreateCubeDataBaseTablesAction(Me.Cube)
    End Sub



    Public Overrides Sub Invoke(engine As EngineContext)
        Try

            ' The order is needed: the schema is created inside the database, and the tables
            ' inside the schema.
            engine.Execute(DataBaseAction)
            engine.Execute(SchemaAction)
            engine.Execute(TablesAction)

            Logger.WriteLine(Language.Literals.TheCubeHasBeenGeneratedCorrectly)
        Catch ex As Exception

            ' The failure is logged, then rethrown with Throw so that the caller still sees the
            ' original exception and its stack trace.
            Logger.WriteLine(Language.Literals.ErrorOccurredDuringCubeCreation)
            Logger.WriteLine(ex.Message)

            Throw
        End Try
    End Sub

    Public Overrides Function ToString() As String
        Return Language.Literals.CubeGeneration
    End Function


    ''' <summary>
    ''' Yields the same three instances in the order that Invoke runs them.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Yield DataBaseAction
        Yield SchemaAction
        Yield TablesAction
    End Function


End Class

Public Class CreateCubeDataBaseTableAction
    Inherits EngineAction

    Private ReadOnly Cube As Cube
    Private ReadOnly AtomicQuery As IAtomicQuery
    Private ReadDataAction As GetSelectDataAction
    Private BulkDataAction As BulkDataTableAction

    Public Sub New(cube As Cube, aq As IAtomicQuery)
        Me.Cube = cube
        AtomicQuery = aq

        ' The branch is chosen here, once; on the other branch both fields stay Nothing, so Invoke
        ' and CreateActions must test the same flag.
        If Me.Cube.IsSydadexServerSource Then
            ReadDataAction = New GetSelectDataAction(Me.Cube.SourceCatalog, aq.RenreVo, String.Format(Language.Literals.ObtainDataParameterBetweenParentheses, aq.Name))

            ' The target is the schema and the query name joined by a dot. TRUNCATE empties the
            ' table before the load, so running the action again replaces the rows instead of
            ' adding to them.
            BulkDataAction = New BulkDataTableAction With {
                .TargetTable = ($"{cube.DataBaseSchema.EncorchetaSiToca}.{AtomicQuery.Name.EncorchetaSiToca}").ToIdentifier(),
                .Connection = cube.Connection,
                .CleanMode = CleanTableMode.TRUNCATE
            }

        End If

    End Sub


    Public Overrides Sub Invoke(engine As EngineContext)

        Dim action As EngineAction

        If Cube.IsSydadexServerSource Then

            ' The read must run first: Data is taken from ReadDataAction only after it has
            ' executed.
            ReadDataAction.Execute(engine)

            BulkDataAction.Data = ReadDataAction.Data

            action = BulkDataAction

        Else
            ' This action is built anew on each Invoke, because it needs the engine's connection
            ' as its target.
            action = LocalBulkAction(engine)

        End If

        engine.Execute(action)

    End Sub

    ''' <summary>
    ''' host ->  Bulka el select
    ''' </summary>
    Private Function LocalBulkAction(jobEngine As EngineContext) As EngineAction

        Dim consulta As ISydadexConsulta = AtomicQuery.RenreVo.ToSydadexConsulta()

        ' The target table is dropped if it exists and then created again, so each run starts from
        ' an empty table.
        Return New BulkInsertTableAction() With {
                .TargetTable = ($"{Cube.DataBaseSchema.EncorchetaSiToca}.{AtomicQuery.Name.EncorchetaSiToca}").ToIdentifier(),
                .Data = consulta,
                .Connection = jobEngine.Connection,
                .Source = Cube.SourceCatalog.DataSource,
                .DropIfExists = True,
                .CreateIfNotExists = True
            }
    End Function



    Public Overrides Function ToString() As String
        Return AtomicQuery.Name
    End Function

    ''' <summary>
    ''' On the local branch nothing is yielded, since its action exists only while Invoke runs.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If Cube.IsSydadexServerSource Then
            Yield ReadDataAction
            Yield BulkDataAction
        End If
    End Function

End Class


Public Class CreateCubeDataBaseTablesAction
    Inherits EngineAction

    Private ReadOnly Actions As IEnumerable(Of EngineAction)

    Public Sub New(cube As Cube)
        ' ToList builds the table actions once, so each enumeration of Actions gives the same
        ' instances that Invoke runs.
        Actions = cube.AtomicQueries().Select(Function(q) New CreateCubeDataBaseTableAction(cube, q)).ToList()
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        For Each a In Actions
            engine.Execute(a)
        Next

        Logger.WriteLine(Language.Literals.AllTablesHaveBeenGeneratedCorrectly)

    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return Actions
    End Function

    Public Overrides Function ToString() As String
        Return Language.Literals.CreateTables
    End Function

End Class


Public Class CreateTableIfNotExistsAction
    Inherits EngineAction
    Private ReadOnly Reader As IDataReader
    Private ReadOnly Table As IIdentifier
    Private ReadOnly Connection As IDataSource

    Public Sub New(ds As IDataSource, reader As IDataReader, table As IIdentifier)
        Connection = ds
        Me.Reader = reader
        Me.Table = table
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)

        ' The action's own connection is used when set, else the engine's.
        Dim ds = Me.Connection.IfIsNull(engine.Connection)
        Dim sql = CreateTableBuilder.GetCreateTable(Reader, Table)
        ExecuteNonQuery(ds, sql, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return "CREATE TABLE IF NOT EXISTS"
    End Function

End Class


''' <summary>
''' Copia estructura y datos desde una base de datos a un fichero
''' </summary>
<SDL("EXPORT DATASET")>
<CategoryAttribute("Bulk")>
Public Class ExportDataSetAction
    Inherits EngineAction

    ''' <summary>
    ''' Conexión servidora
    ''' </summary>
    Public Property Connection As IDataSource
    ''' <summary>
    ''' Fichero de destino
    ''' </summary>
    Public Property Output As FileInfo
    ''' <summary>
    ''' Tablas a incluir. Sólo se incluirán las tablas del conjunto informado.
    ''' </summary>
    Public Property IncludeTables As IEnumerable(Of String)
    ''' <summary>
    ''' Tablas a excluir. Al final de la operación, no se estará el resto de tablas de la BD.
    ''' </summary>
    Public Property ExcludeTables As IEnumerable(Of String)

    Public Overrides Sub Invoke(engine As EngineContext)


        If Output Is Nothing Then Throw New SydadexException(Language.Literals.TheDestinationFileOutputMustBeDefined)

        Dim ds = New DataSet

        Dim conn = Me.Connection
        If conn Is Nothing Then conn = engine.Connection

        ' Tables is an iterator, so the filtering runs only when ToList enumerates it on the next
        ' line.
        Dim tableInfos = Tables(conn)

        For Each t In tableInfos.ToList()

            Logger.WriteLine(String.Format(Language.Literals.ReadingParameter, t.FullTableName))
            Dim tb = ReadTable(t, engine, conn)

            ds.Tables.Add(tb)

        Next

        ' Every table is read into memory before the single save.
        Output.SaveDataset(ds)

    End Sub

    Private Function ReadTable(table As TableInfo, engine As EngineContext, conn As IDataSource) As DataTable
        Return conn.IfIsNull(engine.Connection).ReadTable(table.FullTableName())
    End Function


    Private Iterator Function Tables(connection As IDataSource) As IEnumerable(Of TableInfo)
        Dim exclude As New StringList
        Dim include As New StringList


        If IncludeTables IsNot Nothing Then include.AddRange(IncludeTables)
        If ExcludeTables IsNot Nothing Then exclude.AddRange(ExcludeTables)

        For Each c In connection.GetTablesInfo()
            ' Exclusion is checked first and matches on TableName. Inclusion matches on
            ' FullTableName, and an empty include list keeps every table. For example, with
            ' IncludeTables {"A"} and ExcludeTables {"B"}, only the table whose FullTableName is
            ' "A" is kept, and it is dropped even then if its TableName is "B".
            If exclude.Contains(c.TableName) Then Continue For

            If (include.Count = 0 Or include.Contains(c.FullTableName)) = False Then Continue For

            Yield c

        Next
    End Function

End Class
