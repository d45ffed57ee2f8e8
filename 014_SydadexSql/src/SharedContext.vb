''' <summary>
''' Mutable context passed across components through ISharedContext.
''' </summary>
Friend Class SharedContext
    Implements ISharedContext

    Property Replacements As List(Of Replacement) Implements ISharedContext.Replacements
    Property Connection As IDataSource Implements ISharedContext.Connection
    Property EtlOptions As IEtlOptions Implements ISharedContext.EtlOptions
    Property Catalogs As IEnumerable(Of ICatalog) Implements ISharedContext.Catalogs
    Property ParseOptions As IParseOptions Implements ISharedContext.ParseOptions

    Public ReadOnly Property AssemblyShortDescription As String Implements ISharedContext.AssemblyShortDescription
        Get
            Return $"RenreVo {CurrentDomain.RenreVoVersion}"
        End Get
    End Property

    Property PendingBulks As List(Of PendingBulk) Implements ISharedContext.PendingBulks
    Property DataSources As IEnumerable(Of IDataSource) Implements ISharedContext.DataSources
    ''' <summary>
    ''' The constructors chain down to the options overload, so ParseOptions is set whichever
    ''' constructor is used. The parameterless form picks the SQL Server dialect.
    ''' </summary>
    Public Sub New()
        Me.New(SqlDialect.SQLServer)
    End Sub
    Public Sub New(dialect As SqlDialect)
        Me.New(New ParseOptions With {.SqlDialect = dialect})
    End Sub
    Public Sub New(options As IParseOptions)
        ' A Nothing options argument is replaced by a fresh ParseOptions rather than stored as
        ' Nothing.
        If options Is Nothing Then options = New ParseOptions
        ParseOptions = options
    End Sub
    Public Sub New(cat As ICatalog)
        Me.New({cat})
    End Sub
    Sub New(cats As IEnumerable(Of ICatalog))
        ' Catalog constructors first run the SQL Server default chain, then store the catalogs
        ' through SkipNulls. Every other property starts as Nothing until it is assigned.
        Me.New()
        Catalogs = cats.SkipNulls
    End Sub
End Class
