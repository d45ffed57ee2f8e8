' Holds a database's basic metadata and supplies its tables, schemas, routines, indexes, foreign
' keys, constraints and columns by querying the IDataSource given at construction. When
' UseOdbcSchema is set, tables and columns come from lists preloaded by the constructor or from
' OdbcColumns; otherwise reads query the data source filtered by database_name. Indexes, foreign
' keys, constraints, table models and ODBC columns are cached after the first read, and
' ForgetTables clears only the last two.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

''' <summary>
''' Datos basicos de una base
''' </summary>
Public Class DbInfo
  Inherits ItemInfo
  Implements IDataModel

  Public Property Name As String Implements IDataModel.Name
  Public Property CollationName As String
  Public Property UserAccess As String
  Public Property State As String
  Public Property IsSystemDatabase As Boolean
  ''' <summary>
  ''' The data source used to query the database metadata.
  ''' </summary>
  ''' <remarks>The data source is set during initialization and cannot be changed.</remarks>
  Private ReadOnly DataSource As IDataSource

  ''' <summary>
  ''' Used when tables and schemas were built from the ODBC driver; only this constructor fills
  ''' _OdbcTables, which Tables returns in ODBC mode.
  ''' </summary>
  Public Sub New(row As DataRow, ds As IDataSource, allTables As IEnumerable(Of TableInfo), allSchemas As IEnumerable(Of SchemaInfo))
    Me.New(row, ds)
    Me._OdbcTables = allTables
    Me._OdbcSchemas = allSchemas
  End Sub

  Public Sub New(row As DataRow, ds As IDataSource)
    MyBase.New(row)
    DataSource = ds
  End Sub


  Dim _OdbcTables As IEnumerable(Of TableInfo)
  <JsonIgnore>
  Public ReadOnly Property Tables As IEnumerable(Of TableInfo)
    Get
      Return If(
        DataSource.UseOdbcSchema, _OdbcTables,
        DataSource.GetTablesInfo($"database_name={Name.SydadexSerialize}"))
    End Get
  End Property

  Dim _OdbcSchemas As IEnumerable(Of SchemaInfo)
  <JsonIgnore>
  Public Property Schemas As IEnumerable(Of SchemaInfo)
    Get
      ' A preloaded list wins regardless of UseOdbcSchema; without one, every read queries all
      ' schemas and keeps those whose DatabaseName equals Name.
      Return If(
        Me._OdbcSchemas,
        DataSource.GetSchemasInfo.Where(Function(s) s.DatabaseName = Name))
    End Get
    Set(value As IEnumerable(Of SchemaInfo))
      ' OdbcTables preloads the schemas it built from the driver's tables.
      Me._OdbcSchemas = value
    End Set
  End Property

  <JsonIgnore>
  Public ReadOnly Property Routines As IEnumerable(Of RoutineInfo)
    Get
      ' Not cached, so each read queries the data source again.
      Return DataSource.GetRoutinesInfo($"database_name={Name.SydadexSerialize}")
    End Get
  End Property

  Dim _AllIndexes As List(Of IndexInfo)
  <JsonIgnore>
  Public ReadOnly Property AllIndexes As List(Of IndexInfo)
    Get
      If _AllIndexes Is Nothing Then
        ' Both filter arguments are Nothing here, while AllConstraints filters by database_name;
        ' ForgetTables does not clear this list.
        _AllIndexes = DataSource.GetIndexesInfo(Nothing, Nothing)
      End If
      Return _AllIndexes
    End Get
  End Property

  Dim _AllForeignKeys As List(Of ForeignKeyInfo)
  <JsonIgnore>
  Public ReadOnly Property AllForeignKeys As List(Of ForeignKeyInfo)
    Get
      If _AllForeignKeys Is Nothing Then
        _AllForeignKeys = DataSource.GetForeignKeysInfo(Nothing, Nothing)
      End If
      Return _AllForeignKeys
    End Get
  End Property

  Dim _AllConstraints As List(Of ConstraintInfo)
  <JsonIgnore>
  Public ReadOnly Property AllConstraints As List(Of ConstraintInfo)
    Get
      If _AllConstraints Is Nothing Then
        _AllConstraints = DataSource.GetConstraintsInfo($"database_name={Name.SydadexSerialize}")
      End If
      Return _AllConstraints
    End Get
  End Property

  Dim _TableModels As IEnumerable(Of ITableModel)
  <JsonIgnore>
  Private ReadOnly Property Tables1 As IEnumerable(Of ITableModel) Implements IDataModel.Tables
    Get
      ' Caches the sequence from Tables so IDataModel callers reuse it until ForgetTables resets
      ' it.
      If _TableModels Is Nothing Then _TableModels = Tables
      Return _TableModels
    End Get
  End Property

  Public Sub ForgetTables()
    _TableModels = Nothing
    _AllColumns = Nothing
  End Sub

  Dim _AllColumns As IEnumerable(Of ColumnInfo)
  <JsonIgnore>
  Public ReadOnly Property AllColumns() As IEnumerable(Of ColumnInfo)
    Get
      ' Outside ODBC mode the query runs on every read and _AllColumns is not used; only ODBC mode
      ' caches OdbcColumns.
      If DataSource.UseOdbcSchema = False Then
        Return DataSource.GetColumnsInfo($"database_name={Name.SydadexSerialize}")
      ElseIf _AllColumns Is Nothing Then
        _AllColumns = DataSource.OdbcColumns()
      End If
      Return _AllColumns
    End Get
  End Property


End Class
