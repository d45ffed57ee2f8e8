' Bulk-loads a target table from an external source connection, in one of two modes chosen by the
' constructor. Built from a BulkStatement, it takes the connection string, dialect, timeout and
' RenreVo from the statement, drops and creates the table, and afterwards stores those settings as
' extended properties on the table. Built from only a table identifier, it truncates the table and
' reads the same settings back from the table's extended properties before loading. In both modes
' the transfer itself is a BulkOdbcAction, which Init configures right before it runs.
Imports Sydadex.Sql

Public Class BulkStatementAction
    Inherits EngineAction
    Implements IBulkAction
    Public Const DefaultCommantTimeout As Integer = 30
    Private BulkStatement As BulkStatement
    ''' <summary>
    ''' This is the reload path. It keeps only the table identifier, so BulkStatement stays Nothing
    ''' and CreateActions chooses truncate plus ReadExtendedProperties.
    ''' </summary>
    Sub New(bulk As ExecuteBulkStatement)
        Me.New(bulk.TableIdentifier)
    End Sub
    Sub New(table As IIdentifier)
        TargetTable = table
    End Sub
    ''' <summary>
    ''' Options missing from the statement leave the defaults in place: CommandTimeout 30 and
    ''' Dialect ODBC. ConnectionString stays Nothing in that case and would make Init throw.
    ''' </summary>
    Sub New(bulk As BulkStatement)
        BulkStatement = bulk

        If bulk.ExistsOption("CommandTimeout") Then
            CommandTimeout = bulk.GetOption(Of Integer)("CommandTimeout")
        End If
        If bulk.ExistsOption("ConnectionString") Then
            ConnectionString = bulk.GetOption(Of String)("ConnectionString")
        End If
        If bulk.ExistsOption("Dialect") Then
            Dialect = bulk.GetOption(Of SqlDialect)("Dialect")
        End If
        TargetTable = bulk.TableIdentifier
        RenreVo = BulkStatement.Query.RenreVo
    End Sub
    Friend ReadOnly Property CreateTableForFirstTime As Boolean
        Get
            Return BulkStatement IsNot Nothing
        End Get
    End Property

    Public Property CleanMode As CleanTableMode Implements IBulkAction.CleanMode
    Public Property CommandTimeout As Integer = DefaultCommantTimeout Implements IBulkAction.CommandTimeout
    Public Property CreateIfNotExists As Boolean Implements IBulkAction.CreateIfNotExists
    Public Property SkipEmptyTables As Boolean Implements IBulkAction.SkipEmptyTables
    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
    Public Property Dialect As SqlDialect = SqlDialect.ODBC
    Public Property ConnectionString As String
    Public Property TargetTable As IIdentifier
    ''' <summary>
    ''' Builds a new DatasourceGeneric on every read from the current ConnectionString and Dialect,
    ''' so values changed later by ReadExtendedProperties are seen by the next read.
    ''' </summary>
    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            Return New DatasourceGeneric With {
                .ConnectionString = Me.ConnectionString,
                .Dialect = Me.Dialect
            }
        End Get
    End Property
    Public Property RenreVo As String
    ''' <summary>
    ''' Enviamos los datos al servidor
    ''' </summary>
    Public Overrides Sub Invoke(engine As EngineContext)
        ' Init runs just before MainAction, not at the start, because on a reload the
        ' ReadExtendedProperties task that runs first fills ConnectionString, Dialect and
        ' RenreVo.
        For Each op In SubActions()
            If op Is MainAction Then
                Init()
            End If
            op.Execute(engine)
        Next
    End Sub

    ''' <summary>
    ''' Must run after CreateActions has assigned MainAction and after any ReadExtendedProperties
    ''' task, since it copies the current RenreVo and a freshly built SourceConnection into the main
    ''' action.
    ''' </summary>
    Sub Init()
        If ConnectionString Is Nothing Then
            Throw New SydadexException(String.Format(Language.Literals.ConnectionStringNotSetParameterBetweenParentheses, NameOf(ConnectionString)))
        End If
        MainAction.RenreVo = RenreVo
        MainAction.SourceConnection = SourceConnection
    End Sub

    Dim MainAction As BulkOdbcAction
    Private Const BulkLoadType As String = "BULK"
    ''' <summary>
    ''' Marks the table with LoadType BULK and saves every setting a later reload needs. The reload
    ''' path refuses tables without that mark.
    ''' </summary>
    Sub SetExtendedProperties(engine As EngineContext)
        Dim ds = engine.Connection
        ds.SetExtendedPropertyOnTable(TargetTable, Sydadex.Sql.CronoViews.Procedures.LoadType.ToString, BulkLoadType)
        ds.SetExtendedPropertyOnTable(TargetTable, NameOf(RenreVo), RenreVo.EnUnaLinea)
        ds.SetExtendedPropertyOnTable(TargetTable, NameOf(Dialect), Dialect)
        ds.SetExtendedPropertyOnTable(TargetTable, NameOf(CommandTimeout), CommandTimeout)
        ds.SetExtendedPropertyOnTable(TargetTable, NameOf(ConnectionString), ConnectionString)
    End Sub
    ''' <summary>
    ''' The LoadType marker is checked first, so only tables marked BULK are reloaded. Any other
    ''' value throws before any of this action's settings is overwritten.
    ''' </summary>
    Sub ReadExtendedProperties(engine As EngineContext)
        Dim ds = engine.Connection
        If ds.GetExtendedPropertyOnTable(Of String)(TargetTable, "LoadType") = BulkLoadType Then
            RenreVo = ds.GetExtendedPropertyOnTable(Of String)(TargetTable, NameOf(RenreVo))
            Dialect = ds.GetExtendedPropertyOnTable(Of SqlDialect)(TargetTable, NameOf(Dialect))
            CommandTimeout = ds.GetExtendedPropertyOnTable(Of Integer)(TargetTable, NameOf(CommandTimeout))
            ConnectionString = ds.GetExtendedPropertyOnTable(Of String)(TargetTable, NameOf(ConnectionString))
        Else
            Throw New SydadexException(Language.Literals.TheTableIsNotConfiguredToBeLoadedViaBulk)
        End If
    End Sub

    ''' <summary>
    ''' On first load the order is main action, then SetExtendedProperties, so the properties are
    ''' written once the load has created the table. On reload the order is ReadExtendedProperties,
    ''' then main action, so Init sees the stored settings.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If CreateTableForFirstTime Then
            CleanMode = CleanTableMode.Drop
            CreateIfNotExists = True
        Else
            CleanMode = CleanTableMode.Truncate

            CreateIfNotExists = False
            'Leemos las propiedades extendida de la tabla
            Yield New TaskAction(AddressOf ReadExtendedProperties, Language.Literals.ReadTableExtendedProperties)
        End If

        MainAction = New BulkOdbcAction(Me, TargetTable.FullName)
        Yield MainAction

        If CreateTableForFirstTime Then
            'Establecemos las propiedades extendidas
            Yield New TaskAction(AddressOf SetExtendedProperties, Language.Literals.SetTableEstendedProperties)
        End If
    End Function
End Class
