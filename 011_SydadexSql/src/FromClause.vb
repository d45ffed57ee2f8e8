''' <summary>
''' A FROM clause node that takes one of three shapes, chosen by its constructor: a database name, a
''' plain table list, or a first table with a join list, whose FromTable the constructor sets to
''' that table. Members pick their source by which field is set, checking the database name first,
''' then the table list, then the join list. ClausulaFromRenreVo throws NotImplementedException when
''' none is set. Catalog resolves once and caches: a select from schema builds and initializes a
''' catalog from the clause's own tables and joins, and otherwise the database name supplies it.
''' Setting Catalog also renames the database name.
''' </summary>
Class FromClause
    Inherits ScriptNode
    Friend Property DatabaseName As DatabaseName
    ''' <summary>
    ''' The snowflake whose definition this FROM clause is (set by Snowflake.Initialize).
    ''' </summary>
    Friend Property Snowflake As ISnowflake
    Private ReadOnly FromTableList As QueryTableList
    Private ReadOnly JoinList As QueryJoinList
    Public Sub New(catalogName As DatabaseName)
        Me.DatabaseName = catalogName
    End Sub
    Public Sub New(list As QueryTableList)
        FromTableList = list
    End Sub
    Public Sub New(table As QueryTable, joins As QueryJoinList)
        JoinList = joins
        JoinList.FromTable = table
    End Sub
    Public Function SentenciaCheckSnowflake(config As Config) As String
        Return JoinList.SentenciaCheckSnowflake(config)
    End Function
    Private ReadOnly Property FromTables As IEnumerable(Of QueryTable)
        Get
            If FromTableList IsNot Nothing Then
                Return FromTableList.Items
            ElseIf JoinList IsNot Nothing Then
                Return JoinList.FromTables
            Else
                Return {}
            End If
        End Get
    End Property
    Public Function WithItems(config As Config) As IEnumerable(Of WithItem)

        Return FromTables.Where(Function(f) f?.WithItem(config) IsNot Nothing).
                            Select(Function(f) f.WithItem(config)).ToList

    End Function
    Public ReadOnly Property IsSelectFromSchema As Boolean
        Get
            Return (JoinList IsNot Nothing AndAlso JoinList.IsSelectFromSchema)
        End Get
    End Property
    Public ReadOnly Property IsFromDatabase As Boolean
        Get
            If DatabaseName IsNot Nothing Then
                Return True
            Else
                Return IsSelectFromSchema
            End If
        End Get
    End Property
    Public Function ClausulaFromRenreVo(config As Config) As IClausulaFrom
        Dim catalogo = DatabaseName

        ' The RenreVo target gets the DatabaseName itself. Other targets get a ClausulaFrom built
        ' from the name alone, without any file literal.
        If config.IsRenreVo And catalogo IsNot Nothing Then
            Return catalogo
        ElseIf catalogo IsNot Nothing Then
            Return New ClausulaFrom(catalogo.Name)
        ElseIf FromTableList IsNot Nothing Then
            Return FromTableList
        ElseIf JoinList IsNot Nothing Then
            Return JoinList
        Else
            Throw New NotImplementedException
        End If

    End Function
    Public Function PredicatesCode(config As Config) As IEnumerable(Of String)

        If JoinList Is Nothing Then
            Return {}
        Else

            Return JoinList.Items.Select(Function(join) New With {.join = join, .predicate = join.PredicateCode(config)}).
                                        Where(Function(j) j.predicate IsNot Nothing).
                                        Select(Function(x) x.predicate).
                                        ToList

        End If

    End Function
    Friend ReadOnly Property CatalogSchema As ICatalog
        Get
            If _CatalogSchema Is Nothing Then
                _CatalogSchema =
                    New Catalog With {
                        .Tables = Tables.Select(Function(t) t.ToTable()).ToList,
                        .Joins = Joins.Select(Function(j) j.ToJoin()).ToList
                    }

                _CatalogSchema.InitializeCatalog
            End If

            Return _CatalogSchema
        End Get
    End Property
    Private _CatalogSchema As ICatalog
    Private _MyCatalog As ICatalog
    Public Overrides Property Catalog As ICatalog
        Get
            If _MyCatalog IsNot Nothing Then
                Return _MyCatalog
            ElseIf IsSelectFromSchema Then
                _MyCatalog = CatalogSchema
            ElseIf DatabaseName IsNot Nothing Then
                _MyCatalog = DatabaseName.GetCatalog()
            End If
            Return _MyCatalog
        End Get
        Set(value As ICatalog)
            _MyCatalog = value
            If DatabaseName IsNot Nothing Then
                DatabaseName.Name = value.Name
            End If
        End Set
    End Property
    Public ReadOnly Property Tables As IEnumerable(Of QueryTable)
        Get
            If JoinList Is Nothing Then
                Return FromTableList.Tablas
            Else
                Return {JoinList.FromTable}.Union(Joins.Select(Function(join) join.FromTable2)).ToList
            End If
        End Get
    End Property
    Public Function Joins() As IEnumerable(Of QueryJoin)
        If JoinList Is Nothing Then
            Return {}
        Else
            Return JoinList.Items
        End If
    End Function
    Public ReadOnly Property CheckSnowflake As Checksnowflake
        Get
            Return JoinList?.CheckSnowflake
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return Me.GetType.ToString
    End Function
End Class
