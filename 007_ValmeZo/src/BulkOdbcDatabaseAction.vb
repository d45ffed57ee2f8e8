' Copies a list of tables from an ODBC source, built from ConnectionString and Dialect, into
' TargetSchema on the target connection. CreateActions turns each entry of Tables, or each line
' returned by TablesQuery, into one BulkOdbcAction. Invoke creates the schema first and then runs
' those sub-actions, one after another or in parallel up to MaxDegreeOfParallelism.
Imports Sydadex.Sql

<SDL("BULK ODBC"), CategoryAttribute("Importación y exportación")>
<Obsolete("Se eliminará")>
Public Class BulkOdbcDatabaseAction
    Inherits EngineAction
    Implements IBulkAction, HiddenFeature

    Public Property ConnectionString As String
    Public Property TargetConnection As IDataSource
    Public Property Dialect As SqlDialect = SqlDialect.None
    Public Property TargetSchema As String = "odbc"

    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout
    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
    Public Property CleanMode As CleanTableMode = CleanTableMode.None Implements IBulkAction.CleanMode
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists

    Public Property Tables As IEnumerable(Of String)

    ''' <summary>
    ''' Consulta con las tablas a importar, por si se prefiere en lugar de especificarlas manualmente
    ''' </summary>
    Public Property TablesQuery As IQueryStatement
    Public Property ParallelExecution As Boolean = False
    Public Property MaxDegreeOfParallelism As Integer = 5
    Public Overrides Sub Invoke(engine As EngineContext)
        Dim subacts As List(Of EngineAction) = Me.SubActions.ToList

        ' Only a Nothing list fails here; an empty list passes, and CreateActions then yields no
        ' table actions.
        If Tables Is Nothing Then Throw New SydadexException(Language.Literals.TablesToLoadNotSpecified)

        ' The action's own TargetConnection wins; when it is Nothing, the engine's connection
        ' receives the schema.
        Dim cnn = TargetConnection.IfIsNull(engine.Connection)

        '-----CREAMOS EL ESQUEMA-----
        cnn.CreateSchemaIfNotExist(TargetSchema, engine)

        Me.ExecuteSubActions(subacts, MaxDegreeOfParallelism, ParallelExecution, engine)
    End Sub
    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' A new DatasourceGeneric is built on every read, so later changes to ConnectionString
            ' or Dialect show up in the next read.
            Return New DatasourceGeneric With {.ConnectionString = ConnectionString, .Dialect = Dialect}
        End Get
    End Property
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' Icludir las tablas que devuelva la consulta
        If Tables Is Nothing And TablesQuery IsNot Nothing And TargetConnection IsNot Nothing Then
            Dim dt = TargetConnection.ExecuteQuery(TablesQuery)
            Tables = dt.GetDataAsString(True).Lines.SkipEmpties.ToList
        End If

        For Each tbl In Tables.EmptyIfNull
            Dim tableAlias As String
            ' A SELECT entry is named after the alias of its first table; any other entry keeps
            ' only the last element that DividePorPuntosConsiderandoCorchetes returns.
            If tbl.IsValidSelect Then
                tableAlias = tbl.ToQueryStatement(Nothing).Cast(Of IQueryStatement).FirstTableAliasName
            Else
                tableAlias = tbl.DividePorPuntosConsiderandoCorchetes.Last
            End If
            ' With the default TargetSchema odbc and the alias Clientes, the target is odbc
            ' followed by a dot and whatever EncorchetaSiToca returns for Clientes.
            Dim targetTable = $"{TargetSchema}.{tableAlias.EncorchetaSiToca()}"
            ' Each table action gets this action as its parent and the same TargetConnection,
            ' which may be Nothing.
            Yield New BulkOdbcAction(Me, tbl, targetTable) With {.TargetConnection = Me.TargetConnection}

        Next
    End Function
End Class
