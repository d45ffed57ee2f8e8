''' <summary>
''' What a view or a transpilation is asked with: the engine's context, the connection it runs on and
''' the dialect to fall back on. It stands for the engine's shared context where one is asked for.
''' </summary>
Public Class TranspileContext
    Implements ISharedContext

    ''' <summary>
    ''' The engine's context, if any; the members it shares are read from it.
    ''' </summary>
    Public Property EngineContext As ISharedContext

    Public Property Connection As IDataSource Implements ISharedContext.Connection

    ''' <summary>
    ''' Dialect used when no connection names one.
    ''' </summary>
    Public Property FallbackSqlDialect As SqlDialect?

    ''' <summary>
    ''' Only the schema of the results is asked for, not their rows.
    ''' </summary>
    Public Property SchemaOnly As Boolean

    ''' <summary>
    ''' The connection's dialect, else the engine connection's, else FallbackSqlDialect, else the
    ''' parse options' dialect (SQL Server by default).
    ''' </summary>
    Public ReadOnly Property SqlDialect As SqlDialect
        Get
            Dim options = If(_ParseOptions, EngineContext?.ParseOptions)
            Return If(Connection?.Dialect, If(EngineContext?.Connection?.Dialect, If(FallbackSqlDialect, If(options?.SqlDialect, SqlDialect.SQLServer))))
        End Get
    End Property

    Private _ParseOptions As IParseOptions
    Public Property ParseOptions As IParseOptions Implements ISharedContext.ParseOptions
        Get
            If _ParseOptions Is Nothing AndAlso EngineContext?.ParseOptions Is Nothing Then
                _ParseOptions = New ParseOptions With {.SqlDialect = SqlDialect}
            End If
            Return If(_ParseOptions, EngineContext.ParseOptions)
        End Get
        Set(value As IParseOptions)
            _ParseOptions = value
        End Set
    End Property

    Private _PendingBulks As List(Of PendingBulk)
    ''' <summary>
    ''' The tables still to be loaded before the SQL runs: the engine's list when there is an engine.
    ''' </summary>
    Public Property PendingBulks As List(Of PendingBulk) Implements ISharedContext.PendingBulks
        Get
            Return If(EngineContext Is Nothing, _PendingBulks, EngineContext.PendingBulks)
        End Get
        Set(value As List(Of PendingBulk))
            If EngineContext Is Nothing Then _PendingBulks = value Else EngineContext.PendingBulks = value
        End Set
    End Property

    Private _Replacements As List(Of Replacement)
    Public Property Replacements As List(Of Replacement) Implements ISharedContext.Replacements
        Get
            Return If(_Replacements, EngineContext?.Replacements)
        End Get
        Set(value As List(Of Replacement))
            _Replacements = value
        End Set
    End Property

    Private _Catalogs As IEnumerable(Of ICatalog)
    Public Property Catalogs As IEnumerable(Of ICatalog) Implements ISharedContext.Catalogs
        Get
            Return If(_Catalogs, EngineContext?.Catalogs)
        End Get
        Set(value As IEnumerable(Of ICatalog))
            _Catalogs = value
        End Set
    End Property

    Private _EtlOptions As IEtlOptions
    Public Property EtlOptions As IEtlOptions Implements ISharedContext.EtlOptions
        Get
            Return If(_EtlOptions, EngineContext?.EtlOptions)
        End Get
        Set(value As IEtlOptions)
            _EtlOptions = value
        End Set
    End Property

    Private _DataSources As IEnumerable(Of IDataSource)
    Public Property DataSources As IEnumerable(Of IDataSource) Implements ISharedContext.DataSources
        Get
            Return If(_DataSources, EngineContext?.DataSources)
        End Get
        Set(value As IEnumerable(Of IDataSource))
            _DataSources = value
        End Set
    End Property

    Public ReadOnly Property AssemblyShortDescription As String Implements ISharedContext.AssemblyShortDescription
        Get
            Return If(EngineContext?.AssemblyShortDescription, $"RenreVo {CurrentDomain.RenreVoVersion}")
        End Get
    End Property

    ''' <summary>
    ''' The SQL of each statement, in order, for this context's dialect.
    ''' </summary>
    Public Function Transpile(statements As IEnumerable(Of IStatement)) As IEnumerable(Of String)
        Return statements.SelectMany(Function(stm) Transpile(stm)).ToList
    End Function

    ''' <summary>The statement being transpiled through this context (Transpile), Nothing between statements.</summary>
    Public Property CurrentTuple As IStatement

    Public Function Transpile(statement As IStatement) As IEnumerable(Of String)
        Dim previous = CurrentTuple
        CurrentTuple = statement
        Try
            Return statement.Transpile(Me).ToList
        Finally
            CurrentTuple = previous
        End Try
    End Function

    ''' <summary>
    ''' A copy that can be changed (e.g. its Connection) without changing this one.
    ''' </summary>
    Public Function Clone() As TranspileContext
        Return CType(MemberwiseClone(), TranspileContext)
    End Function

End Class
