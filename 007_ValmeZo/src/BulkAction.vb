' Moves data in bulk from named sources into target tables, one table model at a time. Each table
' finds its source by name. A source is either a direct data source or a catalog definition, which
' is deserialized from its file once and then cached per action. The target is TargetConnection,
' or the engine's connection when that is not set. CreateActions yields the steps in order: create
' the needed schemas, run one BulkTableModelAction per table, then create foreign keys when any
' table declares joins. Initialize assigns each query table the single catalog of its source
' context.
Imports Sydadex.Sql
Imports Microsoft.Data.SqlClient

<Sql.SDL("BULK")>
<Sql.Category("Importación y exportación")>
Public Class BulkAction
    Inherits EngineAction
    Implements IDataModel, IInitialize, Sql.HiddenFeature, IDefineSchemas

    ''' <summary>
    ''' GetSource takes the first entry whose name is equivalent to a table's SourceName, so a later
    ''' entry with the same name is never reached.
    ''' </summary>
    Public Property Sources As IEnumerable(Of ISource)
    Public Property TargetConnection As IDataSource
    ''' <summary>
    ''' Applied only to tables whose identifier has no schema; for example, table Clientes with
    ''' TargetDefaultSchema stg resolves to [stg].[Clientes].
    ''' </summary>
    Public Property TargetDefaultSchema As String
    Public Property Tables As IEnumerable(Of TableModel)
    Public Property Name As String Implements IDataModel.Name
    Public Property CommandTimeout As Integer

    <NoSerialize>
    Private ReadOnly Property IDataModel_Tables As IEnumerable(Of ITableModel) Implements IDataModel.Tables
        Get
            Return Tables
        End Get
    End Property

    ''' <summary>
    ''' Keyed by definition, so each catalog file is read and deserialized once for the life of this
    ''' action.
    ''' </summary>
    Private ReadOnly Property DicCatalogs As New Dictionary(Of CatalogDefinition, ICommonCatalog)

    ''' <summary>
    ''' Resolves the execution context from the table's source, then runs the table's GetRenreVo
    ''' query against it.
    ''' </summary>
    Public Function GetData(table As TableModel) As DataTable
        Dim engine = GetEngineContext(table)
        Return table.GetRenreVo().ExecuteQuery(engine)
    End Function

    Public Function GetIdentifier(table As TableModel) As Sql.IIdentifier
        Dim ti = table.Identifier

        If ti.Schema.IsNullOrEmpty AndAlso Not TargetDefaultSchema.IsNullOrEmpty Then
            Return $"[{TargetDefaultSchema}].[{ti.Name}]".ToIdentifier
        Else
            Return ti
        End If
    End Function

    Public Function AllSchemas() As IEnumerable(Of String) Implements IDefineSchemas.AllSchemas
        ' Collects each table's effective schema after the default schema is applied, then drops
        ' empty and null names and duplicates; returns empty when Tables is Nothing.
        Return Tables.EmptyIfNull.Select(Function(t) GetIdentifier(t).Schema).SkipEmpties.SkipNulls.Distinct
    End Function

    Function GetEngineContext(table As TableModel) As EngineContext
        Dim source = GetSource(table)

        ' A missing SourceName and an unknown name raise different messages; the second includes
        ' the name that was looked up.
        If table.SourceName.IsNullOrEmpty Then Throw New SydadexException(Language.Literals.DataSourceIsNotInformed)
        If source Is Nothing Then Throw New SydadexException($"{Language.Literals.DataSourceNotFound}: {table.SourceName}")

        ' A direct data source gets a fresh context with it as the connection; a catalog supplies
        ' its own prepared context.
        If TypeOf source Is IDataSource Then
            Return New EngineContext With {.Connection = source}
        ElseIf TypeOf source Is CatalogDefinition Then
            Return ReadCatalog(DirectCast(source, CatalogDefinition)).EngineContext
        Else
            Throw New NotExpectedException()
        End If
    End Function

    Function GetTargetConnection(engine As EngineContext) As IDataSource
        Return TargetConnection.IfIsNull(engine.Connection)
    End Function

    ''' <summary>
    ''' Resolves the source the same way as GetEngineContext, but returns Nothing rather than
    ''' throwing for an unknown or unsupported source.
    ''' </summary>
    Function GetDataSource(table As TableModel) As IDataSource
        Dim source = GetSource(table)

        If TypeOf source Is IDataSource Then
            Return source
        ElseIf TypeOf source Is CatalogDefinition Then
            Return ReadCatalog(DirectCast(source, CatalogDefinition)).DataSource
        Else
            Return Nothing
        End If
    End Function

    Function GetSource(table As TableModel) As ISource
        Return Sources.FirstOrDefault(Function(s) s.Name.EsEquivalente(table.SourceName))
    End Function

    Private Function ReadCatalog(catalogDefinition As CatalogDefinition) As ICommonCatalog
        ' The factory runs only on the first request for a definition; later calls return the
        ' cached catalog.
        Return DicCatalogs.GetOrAdd(catalogDefinition, Function() catalogDefinition.ReadAllText.SydadexDeserialize(Of ICommonCatalog))
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        SubActions.Execute(engine)
    End Sub

    Public Sub CreateSchemas(engine As EngineContext)
        For Each schema In AllSchemas()
            ' Each schema is created only if it does not already exist, so rerunning the action
            ' does not fail here.
            Me.GetTargetConnection(engine).CreateSchemaIfNotExist(schema)
        Next
    End Sub

    Public Sub CreateForeignKeys(engine As EngineContext)
        For Each table In Tables
            ' A table with no Joins contributes no foreign keys; each join is turned into SQL and
            ' executed on the target connection.
            For Each join As JoinModel In table.Joins.EmptyIfNull()
                Dim sql = table.CreateForeignKeySql(Me, join, engine)
                Me.GetTargetConnection(engine).ExecuteNonQuery(sql)
            Next
        Next
    End Sub

    Public Sub TryEnsureAllTableWithColumns()
        For Each table In Tables.EmptyIfNull
            ' Only tables with no column list are refreshed from their source, and each refresh is
            ' wrapped in [Try].
            If table.Columns Is Nothing Then [Try](Sub() table.UpdateColumnsFromSource(Me))
        Next
    End Sub

    Public Sub Initialize(opt As InitializationOptions) Implements IInitialize.Initialize
        ' Only query tables that have a query get a catalog.
        For Each t In Tables.EmptyIfNull.OfType(Of QueryTableModel)
            If t.Query IsNot Nothing Then
                ' SingleOrDefault yields Nothing when the context has no catalogs and throws when
                ' it has more than one.
                Dim cat = Me.GetEngineContext(t).Catalogs.SingleOrDefault
                t.Query.Catalog = cat
            End If
        Next
    End Sub

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' Schemas come first so that table creation can place tables in them.
        Yield New TaskAction(AddressOf CreateSchemas, Language.Literals.CreateRequiredSchemas)
        For Each table In Tables
            Yield New BulkTableModelAction(Me, table)
        Next

        ' Foreign keys come after every table step, so all referenced tables already exist.
        If Me.Tables.Any(Function(t) t.Joins.EmptyIfNull.Any) Then
            Yield New TaskAction(AddressOf CreateForeignKeys, Language.Literals.CreateForeignKeys)
        End If
    End Function
End Class
