' Copies the queries of an ExportSource into tables under a target schema. CreateActions yields a
' task that creates the schema first, then one BulkTableAction per query, and Invoke runs these
' sub-actions in order, so the schema exists before any table is loaded. Each BulkTableAction
' finds the query's catalog by GUID, bulk-loads the query's RenreVo from that catalog's data
' source into [schema].[query name], and adds a primary key when the query has key columns.
Imports Sydadex.Sql

''' <summary>
''' Acción seleccionada en el diseñador de SydadexEtl, que ejecuta RenreVo.
''' </summary>
<CategoryAttribute("Ejecución")>
<SDL("EXPORT JOB")>
Public Class ExportJobAction
    Inherits EngineAction
    Implements HiddenFeature


    Public Property Name As String
    Public Property Description As String
    Public Property Source As ExportSource
    Public Property SchemaTarget As String

#Region "TaskAction necessary to DO"

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Fails before any sub-action runs, so no schema or table work happens without a target.
        If SchemaTarget Is Nothing Then
            NotExpectedException.AssertNotNullReference(SchemaTarget, NameOf(SchemaTarget))
        End If
        Me.SubActions.Execute(engine)
    End Sub


#Region "TaskAction to Create Schema and Tables"
    ''' <summary>
    ''' Runs as the first sub-action; the name implies an existing schema is left as it is.
    ''' </summary>
    Private Sub CreateSchema(engine As EngineContext)
        engine.Connection.CreateSchemaIfNotExist(SchemaTarget)
    End Sub

    ''' <summary>
    ''' Doubles as the bulk settings passed to BulkOdbcAction, through IBulkAction.
    ''' </summary>
    Public Class BulkTableAction
        Inherits EngineAction
        Implements IBulkAction

        Public Sub New(source As ExportSource, query As ExportQuery, schemaName As String)
            Me.Source = source
            Me.Query = query
            Me.SchemaTarget = schemaName

            ' Fixed settings: the existing table is dropped and created again, and empty tables
            ' are not skipped.
            Me.CleanMode = CleanTableMode.Drop
            Me.CommandTimeout = 0
            Me.CreateIfNotExists = True
            Me.SkipEmptyTables = False
        End Sub

        Public ReadOnly Property Source As ExportSource
        Public ReadOnly Property Query As ExportQuery
        Public ReadOnly Property SchemaTarget As String
        Public Property CleanMode As CleanTableMode Implements IBulkAction.CleanMode
        Public Property CommandTimeout As Integer Implements IBulkAction.CommandTimeout
        Public Property CreateIfNotExists As Boolean Implements IBulkAction.CreateIfNotExists
        Public Property SkipEmptyTables As Boolean Implements IBulkAction.SkipEmptyTables
        Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
        Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection

        Public Overrides Sub Invoke(engine As EngineContext)

            Dim catalog = engine.GetCatalogByGuid(Query.CatalogGuid)
            ' A missing catalog stops this table with an error naming the GUID.
            If catalog Is Nothing Then Throw New SydadexException(String.Format(Language.Literals.CatalogNotFoundParameterBetweenParentheses, Query.CatalogGuid))
            ' The catalog is set on this action's own cloned query before RenreVo is read.
            Query.Query.Catalog = catalog
            Dim strRenreVo = Query.RenreVo
            Dim sourceDs = catalog.DataSource
            Call (New BulkOdbcAction(Me, sourceDs, strRenreVo, TableId.FullName) With {.RenreVo = strRenreVo}).Execute(engine)

            ' The key is added to engine.Connection, the target, as a separate step labelled
            ' CreatePK, only when the query has key columns.
            If Not Query.KeyColumns.IsEmpty Then
                Dim pkAction = New TaskAction(
                    Sub(ctx)
                        Me.AddPrimaryKey(engine.Connection)
                    End Sub, Language.Literals.CreatePK)
                pkAction.Execute(engine)
            End If
        End Sub

        Public Sub AddPrimaryKey(ds As IDataSource)
            ds.CreatePrimaryKey(TableId, Query.KeyColumns.Select(Function(c) c.Name))
        End Sub


        Public ReadOnly Property TableId As IIdentifier
            Get
                ' For example, schema "stg" and query "Sales" give "[stg].[Sales]".
                Return String.Format("[{0}].[{1}]", Me.SchemaTarget, Query.Name).ToIdentifier
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return NoTranslate($"BULK {Query.Name}")
        End Function
    End Class

#End Region

#End Region

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)

        ' Yielded first so the schema exists before any table action runs.
        Yield New TaskAction(AddressOf CreateSchema, String.Format(Language.Literals.CreateSCHEMAParameterbetweenParentheses, SchemaTarget))

        ' With no Source, only the schema task is produced.
        For Each query In EmptyIfNull(Source?.AllQueries())
            ' Each table action gets its own SydadexClone of the query, which is the object whose
            ' Catalog is set when the action runs.
            Yield New BulkTableAction(Source, query.SydadexClone, Me.SchemaTarget)
        Next
    End Function
End Class
