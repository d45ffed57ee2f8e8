' Wraps a Query built from a catalog file so that it can be exported and also serve as a table of
' a data model. The constructor deserializes the catalog from its location, keeps only its Guid
' and builds the Query from it. Table(engine) later finds the catalog again by that Guid and runs
' the query text, with AdditionalFilter, against it. The name is stored on the Query itself, so
' Name, SourceName and TargetTableName all read and write one value. The query's key columns
' become the primary key of the resulting DataTable.
Imports Sydadex.Sql

<SDL("EXPORT QUERY")>
Public Class ExportQuery
    Implements IExportQueryBase
    Implements ITableModel

    ''' <summary>
    ''' Marked so that serialization skips it.
    ''' </summary>
    <NoSerialize>
    Public Property Source As ExportSource

    ''' <summary>
    ''' The getter returns Nothing and the setter does nothing while Query is Nothing, because the
    ''' name is not kept anywhere else.
    ''' </summary>
    Public Property Name As String Implements IExportQueryBase.Name
        Get
            Return Query?.Name
        End Get
        Set(value As String)
            If Query IsNot Nothing Then
                Query.Name = value
            End If
        End Set
    End Property
    Public Property Query As Query
    Public Property AdditionalFilter As String
    ''' <summary>
    ''' Only the Guid of the catalog is kept, and Table(engine) relies on it to look the catalog up
    ''' again.
    ''' </summary>
    Public Property CatalogGuid As String
    Public Property ExportJoins As IEnumerable(Of JoinModel)

    ''' <summary>
    ''' This leaves Query Nothing, so Query must be assigned before RenreVo, Table or Columns are
    ''' used.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(tableId As IIdentifier,
                   catalogLocation As FileLocation,
                   renreVoText As String)

        ' The identifier's Name becomes the query name.
        Me.New(tableId.Name, catalogLocation, renreVoText)

    End Sub

    Public Sub New(queryName As String,
                    catalogLocation As FileLocation,
                    renreVoText As String)
        ' If deserialization yields Nothing, CatalogGuid is Nothing and the Nothing catalog is
        ' still passed to the Query constructor.
        Dim catalog = catalogLocation.SydadexDeserialize(Of ICommonCatalog)
        CatalogGuid = catalog?.Guid
        Me.Query = New Query(catalog, renreVoText) With {.Name = queryName}
    End Sub

    ''' <summary>
    ''' AdditionalFilter is handed to RenreVoSinGuids along with the query, so a filter set here
    ''' changes what Table executes.
    ''' </summary>
    Public Function RenreVo() As String
        Return Me.Query.RenreVoSinGuids(AdditionalFilter)
    End Function

    Public Function Table(engine As EngineContext) As DataTable
        Dim catalog = engine.GetCatalogByGuid(CatalogGuid)

        ' The message carries the Guid that could not be resolved.
        If catalog Is Nothing Then
            Throw New CronoException(String.Format(ValmeZo.Language.Literals.CatalogNotFoundParameterBetweenParentheses, CatalogGuid))
        End If

        Return Table(catalog)

    End Function

    Public Function Table(catalog As ICommonCatalog) As DataTable

        NotExpectedException.AssertNotNullReference(catalog, NameOf(catalog))
        Dim dt = catalog?.ExecuteQuery(RenreVo)

        If Me.Name IsNot Nothing Then
            dt.TableName = Me.Name
        End If

        ' Key columns are matched to result columns by alias, and SkipNulls drops any alias not
        ' found in the result. For example, if a query has two key columns and only one alias is
        ' in the result, the key has one column.
        Dim pk = Query.Columns.Where(Function(c)
                                         Return c.IsKey
                                     End Function).Select(Function(c)
                                                               Return dt.GetColumnByName(c.Alias)
                                                           End Function).SkipNulls.ToList

        ' With no matching key columns, PrimaryKey is left as the catalog returned it.
        If Not pk.IsEmpty Then
            dt.PrimaryKey = pk.ToArray()
        End If

        Return dt

    End Function

    Public ReadOnly Property Identifier As IIdentifier Implements ITableModel.Identifier
        Get
            Return Me.Name.ToIdentifier
        End Get
    End Property

    Public ReadOnly Property Joins As IEnumerable(Of IJoinModel) Implements ITableModel.Joins
        Get
            ' Returns Nothing when ExportJoins is Nothing.
            Return ExportJoins?.Cast(Of IJoinModel)
        End Get
    End Property

    Public ReadOnly Property Columns As IEnumerable(Of ICommonTableColumn)
        Get
            ' Each enumeration builds new ColumnInfo wrappers over the current query columns.
            Return Query.Columns.Select(Function(column)
                                            Return New ColumnInfo(column)
                                        End Function)
        End Get
    End Property

    ''' <summary>
    ''' The schema is always bracketed, while the name goes through EncorchetaSiToca; schema "dbo"
    ''' gives "[dbo]." followed by that result.
    ''' </summary>
    Public Function TableIdentifier(schemaName As String) As IIdentifier
        Return $"[{schemaName}].{Name.EncorchetaSiToca}".ToIdentifier
    End Function

    ''' <summary>
    ''' As a data model table, an export query is named by its query and has the query's columns.
    ''' </summary>
    Private Property ITableModel_SourceName As String Implements ITableModel.SourceName
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
        End Set
    End Property
    Private Property ITableModel_TargetTableName As String Implements ITableModel.TargetTableName
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
        End Set
    End Property
    Private Property ITableModel_Columns As IEnumerable(Of ICommonTableColumn) Implements ITableModel.Columns
        Get
            Return Columns
        End Get
        Set(value As IEnumerable(Of ICommonTableColumn))
            ' Columns are derived from the Query, so they cannot be replaced through the
            ' interface.
            Throw New NotSupportedException
        End Set
    End Property

End Class
