' Describes one database schema and loads its tables and routines from the data source on first
' access. They stay cached until ForgetTablesAndRoutines clears them. Both fetches use a
' schema_name condition built from the schema name. Create lists every schema by running the
' RenreVo query and wraps each row.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Class SchemaInfo
  Inherits ItemInfo
  Implements IDataModel

  Public Property DatabaseName As String
  Public Property SchemaName As String

  Public Property HasObjects As Boolean

  Private ReadOnly DataSource As IDataSource

  Sub New(row As DataRow, ds As IDataSource)
    MyBase.New(row)
    Me.DataSource = ds
  End Sub

  Sub New(row As DataRow, ds As IDataSource, allTables As IEnumerable(Of TableInfo))
    MyBase.New(row)
    Me.DataSource = ds
    Me._Tables = allTables
    ' When tables are supplied up front, HasObjects only reflects whether that list has any
    ' entries.
    Me.HasObjects = _Tables.Any
  End Sub

  Private Function Filter() As String
    ' Single quotes are doubled so the name stays a literal: a'b becomes schema_name='a''b'.
    Return $"schema_name='{Strings.Replace(SchemaName, "'", "''")}'"
  End Function

  ''' <summary>The database the schema belongs to: its tables get it too, to resolve their related metadata.</summary>
  Public Sub Load(db As DatabaseInfo)
    ' Reads the field rather than the property, so tables not yet fetched are not loaded here.
    _Tables?.ForEach(Sub(t) t.Load(db))
  End Sub

  Private _Tables As List(Of TableInfo)
  Public ReadOnly Property Tables As List(Of TableInfo)
    Get
      If _Tables Is Nothing Then
        _Tables = DataSource.GetTablesInfo(Filter, Nothing).ToList
      End If
      Return _Tables
    End Get
  End Property

  Private _Routines As List(Of RoutineInfo)
  Public ReadOnly Property Routines As List(Of RoutineInfo)
    Get
      If _Routines Is Nothing Then
        _Routines = DataSource.GetRoutinesInfo(Filter).ToList
      End If
      Return _Routines
    End Get
  End Property

  Public ReadOnly Property Name As String Implements IDataModel.Name
    Get
      Return $"{DatabaseName.EncorchetaSiToca}.{SchemaName.EncorchetaSiToca}"
    End Get
  End Property

  <JsonIgnore>
  Private ReadOnly Property IDataModel_Tables As IEnumerable(Of ITableModel) Implements IDataModel.Tables
    Get
      Return Tables
    End Get
  End Property

  Public Sub ForgetTablesAndRoutines()
    ' With ODBC schema reading the caches are kept. Otherwise the next access refetches, which
    ' also discards tables passed to the constructor.
    If Not DataSource.UseOdbcSchema Then
      _Tables = Nothing
      _Routines = Nothing
    End If
  End Sub

  ''' <summary>
  ''' has_objects is true when the schema appears among the tables or the routines.
  ''' </summary>
  Public Shared Function RenreVo() As String
    Return "

select 
	s.database_name,
	s.schema_name,
	s.schema_owner,
	if(coalesce(tabs.schema_name,procs.schema_name) is not null) has_objects
from crono$schemas s
left join (select distinct database_name,schema_name from crono$tables) tabs using (database_name,schema_name) 
left join (select distinct database_name,schema_name from crono$routines) procs using  (database_name,schema_name) 


".TrimAllWhitespace

  End Function

  Public Shared Function Create(ds As IDataSource, logger As Logger) As IEnumerable(Of SchemaInfo)

    Dim msg = String.Format(Language.Literals.ReadMetadataColonParameter, "crono.schemas")

    Dim q = RenreVo.ToQueryStatement(msg)

    ' ToList runs the query immediately. Each schema is built without tables, so they load lazily
    ' on first access.
    Return ds.ExecuteQuery(q).Rows.Cast(Of Object).Select(Function(row) New SchemaInfo(row, ds)).ToList


  End Function

End Class
