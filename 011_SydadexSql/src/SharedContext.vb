''' <summary>
''' Holds the settings shared during a transpile run: parse options, replacements, connection, ETL
''' options and catalogs. Every constructor ends in the options constructor, so ParseOptions is
''' always set; the parameterless and catalog constructors pick the SQL Server dialect.
''' </summary>
Friend Class SharedContext
  Implements ISharedContext

  Public Sub New
    Me.New(SqlDialect.SQLServer)
  End Sub

  Public Sub New(dialect As SqlDialect)
    Me.New(New ParseOptions() With {.SqlDialect = dialect})
  End Sub

  Public Sub New(options As IParseOptions)
    ' A Nothing options argument falls back to a fresh ParseOptions with its own defaults.
    If options Is Nothing Then options = New ParseOptions
    Me.ParseOptions = options
  End Sub

  Public Sub New(cat As ICatalog)
    Me.New(New ICatalog() {cat})
  End Sub

  Public Sub New(cats As IEnumerable(Of ICatalog))
    Me.New
    ' Catalogs are set after the chained constructor, with Nothing entries dropped through
    ' SkipNulls.
    Me.Catalogs = cats.SkipNulls
  End Sub

#Region "ISharedContext"
  Public Property Replacements As List(Of Replacement) Implements ISharedContext.Replacements
  Public Property Connection As IDataSource Implements ISharedContext.Connection
  Public Property EtlOptions As IEtlOptions Implements ISharedContext.EtlOptions
  Public Property Catalogs As IEnumerable(Of ICatalog) Implements ISharedContext.Catalogs

  Public Property ParseOptions As IParseOptions Implements ISharedContext.ParseOptions

  Public ReadOnly Property AssemblyShortDescription As String Implements ISharedContext.AssemblyShortDescription
    Get
      Return $"RenreVo {CurrentDomain.RenreVoVersion}"
    End Get
  End Property

#End Region
End Class
