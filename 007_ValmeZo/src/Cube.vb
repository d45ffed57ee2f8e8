' Builds a cube database: it creates the database and schema if they are missing, then one table
' per atomic query of the cube, filled with data. CreateCubeDataBaseAction runs three child
' actions through engine.Execute: database, then schema, then tables. The tables action expands
' into one table action per atomic query. Each table action either reads a DataTable from the
' source catalog and hands it to BulkDataTableAction (crono server sources), or builds a
' BulkInsertTableAction that streams from the catalog's data source into the engine connection.
' Table names are the cube schema and query name, each passed through EncorchetaSiToca.
Imports ValmeZo.Language
Imports Sydadex.Sql

''' <summary>
''' Acción que genera un cubo de datos
''' </summary>
Public Class CreateCubeDataBaseAction
    Inherits EngineAction

    Private ReadOnly DataBaseAction As CreateIfNotExistsAction
    Private ReadOnly SchemaAction As CreateIfNotExistsAction
    Private ReadOnly TablesAction As CreateCubeDataBaseTablesAction
    Private ReadOnly CurrentCube As Cube

    Public Sub New(cube As Cube)
        Me.CurrentCube = cube

        ' DirectCast requires the cube connection to be a DatasourceSqlServer; any other type
        ' throws InvalidCastException here, at construction.
        Dim actualConnection = DirectCast(Me.CurrentCube.Connection, DatasourceSqlServer)
        DataBaseAction = New CreateIfNotExistsAction(DataBaseObjectTypes.DataBase, actualConnection.DatabaseName)
        SchemaAction = New CreateIfNotExistsAction(DataBaseObjectTypes.Schema, Me.CurrentCube.DataBaseSchema)
        TablesAction = New CreateCubeDataBaseTablesAction(Me.CurrentCube)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The order matters, since the schema needs the database and the tables need the schema.
        ' On failure, both messages are logged and Throw rethrows the original exception with its
        ' stack trace.
        Try
            engine.Execute(DataBaseAction)

            engine.Execute(SchemaAction)

            engine.Execute(TablesAction)

            Logger.WriteLine(Literals.TheCubeHasBeenGeneratedCorrectly)
        Catch ex As Exception
            Logger.WriteLine(Literals.ErrorOccurredDuringCubeCreation)
            Logger.WriteLine(ex.Message)

            Throw
        End Try
    End Sub

    Public Overrides Function ToString() As String
        Return Literals.CubeGeneration
    End Function

    ''' <summary>
    ''' Exposes the same three instances that Invoke executes, in execution order.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Yield DataBaseAction
        Yield SchemaAction
        Yield TablesAction
    End Function
End Class

Public Class CreateCubeDataBaseTableAction
    Inherits EngineAction

    Private ReadOnly CurrentCube As Cube
    Private ReadOnly AtomicQuery As IAtomicQuery

    Private ReadDataAction As GetSelectDataAction   ' Accedemos al origen
    Private BulkDataAction As BulkDataTableAction   ' Insertamos data al cubo

    Public Sub New(cube As Cube, aq As IAtomicQuery)
        Me.CurrentCube = cube
        Me.AtomicQuery = aq

        ' The read and bulk actions exist only for crono server sources. Otherwise both fields
        ' stay Nothing, and Invoke builds a local action on every call.
        If Me.CurrentCube.IsCronoServerSource Then
            ReadDataAction = New GetSelectDataAction(Me.CurrentCube.SourceCatalog, aq.RenreVo, String.Format(Literals.ObtainDataParameterBetweenParentheses, aq.Name))

            BulkDataAction = New BulkDataTableAction With {
                .TargetTable = $"{cube.DataBaseSchema.EncorchetaSiToca()}.{AtomicQuery.Name.EncorchetaSiToca()}".ToIdentifier,
                .Connection = cube.Connection,
                .CleanMode = CleanTableMode.Drop}
        End If
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim action As EngineAction

        If CurrentCube.IsCronoServerSource Then
            ' The read runs directly, not through the engine, so its Data is filled before being
            ' handed to the bulk action.
            ReadDataAction.Execute(engine)

            BulkDataAction.Data = ReadDataAction.Data
            action = BulkDataAction
        Else
            action = LocalBulkAction(engine)
        End If

        engine.Execute(action)
    End Sub

    ''' <summary>
    ''' Uses the engine's connection as destination and the catalog's data source as source.
    ''' DropIfExists makes every run rebuild the table from scratch.
    ''' </summary>
    Private Function LocalBulkAction(jobEngine As EngineContext) As EngineAction
        Dim renreVo = Me.AtomicQuery.RenreVo.ToQueryStatement(Nothing)
        Return New BulkInsertTableAction() With {
            .TargetTable = $"{Me.CurrentCube.DataBaseSchema.EncorchetaSiToca()}.{AtomicQuery.Name.EncorchetaSiToca()}".ToIdentifier,
            .Data = renreVo,
            .Connection = jobEngine.Connection,
            .Source = Me.CurrentCube.SourceCatalog.DataSource,
            .DropIfExists = True,
            .CreateIfNotExists = True}
    End Function

    Public Overrides Function ToString() As String
        Return AtomicQuery.Name
    End Function

    ''' <summary>
    ''' The local path yields no children, because its action is created only when Invoke runs.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If CurrentCube.IsCronoServerSource Then
            Yield ReadDataAction
            Yield BulkDataAction
        End If
    End Function
End Class

Public Class CreateCubeDataBaseTablesAction
    Inherits EngineAction

    Private ReadOnly Actions As IEnumerable(Of EngineAction)
    Public Sub New(cube As Cube)
        ' ToList fixes the instances, so Invoke and CreateActions work on the same table actions.
        Actions = cube.AtomicQueries().Select(Of CreateCubeDataBaseTableAction)(
            Function(q) New CreateCubeDataBaseTableAction(cube, q)).ToList
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        For Each action In Actions
            engine.Execute(action)
        Next

        Logger.WriteLine(Literals.AllTablesHaveBeenGeneratedCorrectly)
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return Actions
    End Function

    Public Overrides Function ToString() As String
        Return Literals.CreateTables
    End Function
End Class


''' <summary>
''' Acción que obtiene la notación SQL de los registros.
''' </summary>
Public Class GetSelectDataAction
    Inherits EngineAction

    Private ReadOnly DataCatalog As ICommonCatalog
    Private ReadOnly Description As String

    Public Property Data As DataTable

    Public Property RenreVoCode As String

    ''' <summary>
    ''' Description is only what ToString returns; it defaults to "SELECT DATA".
    ''' </summary>
    Public Sub New(catalog As ICommonCatalog,
                   renreVo As String,
                   Optional descriptino As String = "SELECT DATA")

        Me.DataCatalog = catalog
        Me.RenreVoCode = renreVo
        Me.Description = descriptino
    End Sub

    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class
