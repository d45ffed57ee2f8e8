Imports Sydadex.Sql

''' <summary>
''' A table or view of a connected database, as the crono.tables view gives it (one row each);
''' properties take the row's columns by name (database_name → DatabaseName ...). Its columns,
''' indexes, foreign keys and constraints are read from the data source on first use, or taken from a
''' database snapshot by Load.
''' </summary>
Partial Public Class TableInfo
    Inherits ItemInfo

    Public Property DatabaseName As String
    Public Property SchemaName As String
    Public Property TableName As String
    Public Property TableType As String
    Public Property IsTable As Boolean
    Public Property IsView As Boolean
    Public Property CreatedDate As Date?
    Public Property LastAlteredDate As Date?

    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property DataSource As IDataSource

    Public Sub New(row As DataRow, ds As IDataSource)
        MyBase.New(row)
        Me.DataSource = ds
    End Sub

    Public ReadOnly Property Identifier As IIdentifier
        Get
            Return FullTableName.ToIdentifier
        End Get
    End Property

    Public ReadOnly Property FullTableName As String
        Get
            Return $"{SchemaName.EncorchetaSiToca}.{TableName.EncorchetaSiToca}"
        End Get
    End Property

    Public ReadOnly Property FullSchemaName As String
        Get
            Return $"{DatabaseName.EncorchetaSiToca}.{SchemaName.EncorchetaSiToca}"
        End Get
    End Property

    Public Function BusinessKeyName() As String
        Return Identifier.TableBusinessKeyName
    End Function

    ''' <summary>
    ''' Filter of the metadata views on this table's rows.
    ''' </summary>
    Private Function Filter() As String
        Return $"schema_name='{SchemaName?.Replace("'", "''")}' AND table_name='{TableName?.Replace("'", "''")}'".NoTranslate
    End Function

    Private Function IsOwnRow(schema As String, table As String) As Boolean
        Return schema.EsIgualA(SchemaName) AndAlso table.EsIgualA(TableName)
    End Function

#Region "Columns, indexes, foreign keys and constraints"

    Private _Columns As List(Of ColumnInfo)
    Private _Indexes As List(Of IndexInfo)
    Private _ForeignKeys As List(Of ForeignKeyInfo)
    Private _Constraints As List(Of ConstraintInfo)

    Public ReadOnly Property AreColumnsLoaded As Boolean
        Get
            Return _Columns IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Takes this table's part of what a database snapshot already read.
    ''' </summary>
    Public Sub Load(db As DatabaseInfo)
        LoadFrom(db.AllColumns, db.AllIndexes, db.AllForeignKeys, db.AllConstraints)
    End Sub

    Public Sub Load(db As MemorizedDb)
        LoadFrom(db.AllColumns, db.AllIndexes, db.AllForeignKeys, db.AllConstraints)
    End Sub

    Private Sub LoadFrom(columns As IEnumerable(Of ColumnInfo), indexes As IEnumerable(Of IndexInfo), foreignKeys As IEnumerable(Of ForeignKeyInfo), constraints As IEnumerable(Of ConstraintInfo))
        SetColumns(columns.EmptyIfNull.Where(Function(c) IsOwnRow(c.SchemaName, c.TableName)))
        _Indexes = indexes.EmptyIfNull.Where(Function(i) IsOwnRow(i.SchemaName, i.TableName)).ToList
        _ForeignKeys = foreignKeys.EmptyIfNull.Where(Function(fk) IsOwnRow(fk.SchemaName, fk.TableName)).ToList
        _Constraints = constraints.EmptyIfNull.Where(Function(c) IsOwnRow(c.SchemaName, c.TableName)).ToList
    End Sub

    Private Sub SetColumns(columns As IEnumerable(Of ColumnInfo))
        _Columns = columns.OrderBy(Function(c) c.Position).ToList
        _Columns.ForEach(Sub(c) c.Table = Me)
    End Sub

    Public Function GetColumns(Optional logger As Logger = Nothing) As List(Of ColumnInfo)
        If _Columns Is Nothing Then SetColumns(DataSource.GetColumnsInfo(Filter, logger))
        Return _Columns
    End Function

    Public Function FindColumn(name As String, Optional logger As Logger = Nothing) As ColumnInfo
        Return GetColumns(logger).FirstOrDefault(Function(c) c.Name.EsIgualA(name))
    End Function

    Public Function GetIndexes(Optional logger As Logger = Nothing) As List(Of IndexInfo)
        If _Indexes Is Nothing Then _Indexes = DataSource.GetIndexesInfo(Filter, logger)
        Return _Indexes
    End Function

    Public ReadOnly Property Columns As List(Of ColumnInfo)
        Get
            Return GetColumns()
        End Get
    End Property

    ''' <summary>The names of the primary key's columns, in column order.</summary>
    Public ReadOnly Property PrimaryKeys As IEnumerable(Of String)
        Get
            Return GetColumns().Where(Function(c) c.IsPrimaryKey).Select(Function(c) c.Name).ToList
        End Get
    End Property

    Public ReadOnly Property Indexes As List(Of IndexInfo)
        Get
            Return GetIndexes()
        End Get
    End Property

    Public Function FindIndex(name As String, Optional logger As Logger = Nothing) As IndexInfo
        Return GetIndexes(logger).FirstOrDefault(Function(i) i.IndexName.EsIgualA(name))
    End Function

    ''' <summary>
    ''' The unique index that holds the table's business key, Nothing when there is none.
    ''' </summary>
    Public ReadOnly Property BkIndex As IndexInfo
        Get
            Return FindIndex(BusinessKeyName)
        End Get
    End Property

    Public Function GetForeignKeys(Optional logger As Logger = Nothing) As List(Of ForeignKeyInfo)
        If _ForeignKeys Is Nothing Then _ForeignKeys = DataSource.GetForeignKeysInfo(Filter, logger)
        Return _ForeignKeys
    End Function

    Public ReadOnly Property ForeignKeys As List(Of ForeignKeyInfo)
        Get
            Return GetForeignKeys()
        End Get
    End Property

    ''' <summary>
    ''' Foreign keys of other tables that point at this one.
    ''' </summary>
    Public Function GetReferencedForeignKeys() As IEnumerable(Of ForeignKey)
        Return DataSource.GetReferencedForeignKeysMetadata(Identifier).Select(Function(fk) New ForeignKey(fk))
    End Function

    Public Function GetConstraints(Optional logger As Logger = Nothing) As List(Of ConstraintInfo)
        If _Constraints Is Nothing Then _Constraints = DataSource.GetConstraintsInfo(Filter, logger).ToList
        Return _Constraints
    End Function

    Public Function FindConstraint(name As String, Optional logger As Logger = Nothing) As ConstraintInfo
        Return GetConstraints(logger).FirstOrDefault(Function(c) c.ConstraintName.EsIgualA(name))
    End Function

#End Region

    ''' <summary>
    ''' CREATE TABLE of the table as it stands: its columns in order with their types and nullability.
    ''' </summary>
    Public Function CreateTableRenreVo() As String
        Dim columns = GetColumns().Select(Function(c) $"{c.Name.EncorchetaSiToca} {c.FullSqlType}{If(c.IsNullable, "", " NOT NULL")}")
        Return $"CREATE TABLE {FullTableName} ({columns.JoinComma})"
    End Function

End Class
