Imports Sydadex.Sql
Imports Sydadex.Sql.Serialization
Imports ValmeZo.Language

''' <summary>
''' No tiene sentido seguir manteniendola tal cual está ahora (exports) porque las importaciones son más
''' potentes. En el caso de querer exportar datos sobre el DW, es mejor crear un nuevo Source, hacer los
''' imports desde la fuente antes de importar, cosa que hacemos con los imports de las bases intermedias CORE,
''' y marcar todas las tablas como 'destination'. Así tenemos "la fuente", que es el nuevo Súper Catálogo
''' (un catálogo que incluye todas las tablas de todos los catálogos de datos, donde el nombre de cada
''' catálogo de momento se incluye en el nombre de tabla) y el destino, que es el que ya tenemos en el DW
''' </summary>
<SDL("DATABASE TARGET")>
<Obsolete("Ahora usamos los trabajos de importación")>
<Description(GetType(Literals), "Database")>
Public Class DatabaseTarget

    Public Property SchemaTarget As String
    Public ReadOnly Property Name As String
        Get
            Return $"BULK {Literals.TargetSchemaColon}{SchemaTarget};"
        End Get
    End Property

    ' Podemos meter acciones preliminares, por ejemplo un TurnoffTriggers... Ya que todo esto está envuelto en una
    ' transacción es muy importante evitar cualquier cosa que al final provoque COMMIT automático y nos vaya a romper
    ' la coherencia de los datos si la transacción termina fallando. Por ejemplo, crear una tabla sí, pero truncarla
    ' o borrarla no, a no ser que sea una tabla temporal, en cuyo caso al final del script borramos
    Public Function RenreVo(source As ExportSource, Optional engine As EngineContext = Nothing) As String
        ' Only actions of type ExecuteNonQueryAction add SQL to the script. Any other action from
        ' CreateActions is left out, and only the code of each one is kept.
        Return CreateActions(source, engine).OfType(Of ExecuteNonQueryAction).Select(Function(item) New With {item, .code = item.RenreVo}).Select(Function(a) a.code).JoinSpacedLines
    End Function

    ''' <summary>The catalogs are the engine's (EngineContext.GetCatalogByGuid), as ExportJobAction reads them.</summary>
    Private Iterator Function AllQueriesWithCatalog(source As ExportSource, engine As EngineContext) As IEnumerable(Of ExportQuery)
        For Each item In (source?.AllQueries).EmptyIfNull
            Dim copy = item.SydadexClone
            ' The catalog is set on the clone, not on the item from source. BulkTableAction needs
            ' this catalog for its constructor check.
            copy.Query.Catalog = engine?.GetCatalogByGuid(item.CatalogGuid)
            Yield copy
        Next
    End Function

    Public Sub CreateSchema(engine As EngineContext)
        engine.Connection.CreateSchemaIfNotExist(Me.SchemaTarget)
    End Sub

    Public Class BulkTableAction
        Inherits EngineAction : Implements IBulkAction

        Public ReadOnly Property Source As ExportSource
        Public ReadOnly Property Query As ExportQuery
        Public ReadOnly Property SchemaTarget As String
        ''' <summary>
        ''' Que pasamos delete a la tabla
        ''' </summary>
        Public Property CleanMode As CleanTableMode = CleanTableMode.Drop Implements IBulkAction.CleanMode
        ''' <summary>
        ''' Timeout para los comandos de drop/delete/insert... lo pasamos a 0 por defecto porque en fuentes
        ''' de miles de millones de registros podemos tardar mucho más que los 30 segundos default
        ''' </summary>
        Public Property CommandTimeout As Integer = 0 Implements IBulkAction.CommandTimeout

        Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
        ''' <summary>
        ''' Si tiene esto a True sustituimos la creación de la tabla (que deliberadamente borra la tabla
        ''' si existe previamente) por un DELETE (que sólo se hace si la tabla tiene algún registro)
        ''' </summary>
        Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables

        Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
        Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Public Sub New(source As ExportSource, query As ExportQuery, schemaName As String)
            ' Callers must pass a query whose Query.Catalog is already set. AllQueriesWithCatalog
            ' does this; a query built any other way fails here.
            NotExpectedException.Assert(query.Query?.Catalog IsNot Nothing, "Problema imprevisto.")
            _Source = source
            _Query = query
            _SchemaTarget = schemaName
        End Sub

        Public Overrides Sub Invoke(engine As EngineContext)
            ' Runs the steps from CreateActions in the order they are yielded: the bulk copy
            ' first, then the primary key.
            Me.SubActions.Execute(engine)
        End Sub

        Public Sub AddPrimaryKey(engine As EngineContext)
            Dim columns = Query.KeyColumns.Select(Function(c) c.Name)
            Me.DataSource.CreatePrimaryKey(Me.TableId, columns)
        End Sub

        Public ReadOnly Property TableId As IIdentifier
            Get
                Return String.Format("[{0}].[{1}]", SchemaTarget, Query.Name).ToIdentifier
            End Get
        End Property

        Public ReadOnly Property DataSource As IDataSource
            Get
                ' The catalog that AllQueriesWithCatalog set on the query (the constructor checks it).
                Return Query.Query.Catalog?.DataSource
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return $"BULK {Query.Name}".NoTranslate
        End Function

        Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
            Dim code = Query.RenreVo
            ' The query's SQL is bulk-copied into the table named by TableId, inside SchemaTarget.
            Yield New BulkOdbcAction(Me, Me.DataSource, code, TableId.FullName) With {.RenreVo = code}

            ' A primary key step is added only when the query declares key columns. It comes after
            ' the copy, so the key is built on the loaded table.
            If Not Query.KeyColumns.IsEmpty Then
                Yield New TaskAction(AddressOf AddPrimaryKey, Literals.CreatePK)
            End If
        End Function

    End Class

    Public Iterator Function CreateActions(source As ExportSource, Optional engine As EngineContext = Nothing) As IEnumerable(Of EngineAction)
        ' The schema step is yielded first, so the schema exists before any bulk copy writes to
        ' it.
        Yield New TaskAction(AddressOf CreateSchema, String.Format(Literals.CreateSCHEMAParameterbetweenParentheses, Me.SchemaTarget))

        For Each item In CreateBulkActions(source, engine)
            Yield item
        Next
    End Function

    Public Iterator Function CreateBulkActions(source As ExportSource, Optional engine As EngineContext = Nothing) As IEnumerable(Of EngineAction)
        For Each item In AllQueriesWithCatalog(source, engine).EmptyIfNull
            Yield New BulkTableAction(source, item, Me.SchemaTarget)
        Next
    End Function

End Class
