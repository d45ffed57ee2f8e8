' Loads index metadata, one IndexInfo per row of a query that joins each index to a count of its
' columns. The inherited constructor fills the properties from matching result columns. The
' instance methods then build description text and a DROP INDEX statement from those properties.
Imports Sydadex.Sql

Public Class IndexInfo
  Inherits ValmeZo.ItemInfo

  ''' <summary>
  ''' The left join keeps indexes that have no column rows, and their columns_count and column_name
  ''' stay null. column_name comes from an if on columns_count = 1.
  ''' </summary>
  Private Const indexesSql As String = "

select 
	i.database_name,
	i.schema_name,
	i.table_name,
	i.index_name,
	i.is_unique,
	i.is_primary_key,
	i.is_disabled,
	i.is_clustered,
	cols.columns_count,
	cols.column_name
from sydadex.indexes i
left join (
	select database_name,schema_name,index_name,count(*) columns_count,if(columns_count=1, max(column_name)) column_name
	from sydadex.index_columns 
) cols using (database_name,schema_name,index_name)

"

  Public Property IndexName As String
  Public Property IsClustered As Boolean
  Public Property IsUnique As Boolean
  Public Property IsPrimaryKey As Boolean
  Public Property IsDisabled As Boolean

  Public Property SchemaName As String
  Public Property TableName As String

  Public Property ColumnsCount As Integer
  Public Property ColumnName As String

  Public Sub New(row As DataRow)
    MyBase.New(row)

  End Sub

  ''' <summary>
  ''' Returns the SQL description: {UNIQUE|NONUNIQUE} INDEX | PRIMARY KEY, followed by the index name
  ''' </summary>
  Public Function SqlDescription() As String
    Dim typ As String = Nothing
    ' Primary key takes precedence over uniqueness. An index flagged both primary key and unique
    ' is described as "PRIMARY KEY".
    If IsPrimaryKey Then
      typ = "PRIMARY KEY"
    ElseIf IsUnique Then
      typ = "UNIQUE INDEX"
    Else
      typ = "NONUNIQUE INDEX"
    End If
    Return $"{typ} {IndexName.EncorchetaSiToca}"
  End Function

  Public Function UniqueIndexType() As String
    ' For a unique clustered index the list holds "UNIQUE" then "CLUSTERED". A nonunique,
    ' non-clustered index gives just "NONUNIQUE".
    Dim result As New List(Of String) From {If(IsUnique, "UNIQUE", "NONUNIQUE")}
    If IsClustered Then result.Add("CLUSTERED")
    Return result.JoinSpace
  End Function

  Public Function TableIdentifier() As Sydadex.Sql.IIdentifier
    Return String.Format("[{0}].[{1}]", SchemaName, TableName).ToIdentifier
  End Function

  Public Function DropSql() As String
    ' IndexName is wrapped in brackets directly here, whereas SqlDescription passes it through
    ' EncorchetaSiToca.
    Return $"DROP INDEX [{IndexName}] ON {TableIdentifier.FullName}"
  End Function

  Public Shared Function RenreVo() As String
    Return indexesSql.TrimAllWhitespace
  End Function


  Public Shared Function Create(ds As Sydadex.Sql.IDataSource, filter As String, logger As Logger) As IEnumerable(Of IndexInfo)
    Const KeyTableName As String = "sydadex.index_columns"
    Dim msgMetadata = String.Format(ValmeZo.Language.Literals.ReadMetadataColonParameter, KeyTableName)
    Dim metaDataSql As String = ValmeZo.IndexInfo.RenreVo
    ' A filter is put in front of the query as its own "SELECT WHERE" line. Without a filter,
    ' every row the query returns is kept.
    If Not filter Is Nothing Then
      metaDataSql = $"SELECT WHERE {filter}{vbNewLine}{metaDataSql}".NoTranslate
    End If
    Dim queryIdx As Sydadex.Sql.IQueryStatement =
      metaDataSql.ToQueryStatement(msgMetadata)

    ' Rows are cast to Object here and cast back with DirectCast when each IndexInfo is built.
    Dim indexesRows = ds.ExecuteQuery(queryIdx).Rows.Cast(Of Object)

    ' The result is sorted by schema then table. The order of indexes within one table is left as
    ' the query returned it.
    Dim retrows = indexesRows _
      .Select(Function(row) New With {row, .idx = New ValmeZo.IndexInfo(DirectCast(row, DataRow))}) _
      .OrderBy(Function(a) a.idx.SchemaName) _
      .ThenBy(Function(a) a.idx.TableName) _
      .Select(Function(a) a.idx) _
      .ToList
    Return retrows
  End Function

End Class
