' Exposes a data source's schemas, tables, routines, indexes, columns, foreign keys and
' constraints as lists, each fetched on first access and then cached for the life of the instance.
' Schemas and tables also receive this object through Load, so they can reach the other lists; the
' remaining lists are returned as fetched. Nothing is ever refreshed, so new metadata needs a new
' instance.
Imports Sydadex.Sql
Imports Sydadex.Sql.CoreModule
Imports System
Imports System.Buffers.Text
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Net.Mail

<Obsolete("Esta clase es muy similar a DbInfo y apenas se usa. Preferimos la DbInfo.")>
Public Class DatabaseInfo
    Inherits [Object]

    Friend ReadOnly DataSource As IDataSource

    Public Sub New(ds As IDataSource)
        Me.DataSource = ds
    End Sub


    Private _Schemas As List(Of SchemaInfo)
    ReadOnly Property Schemas As List(Of SchemaInfo)
        Get
            If _Schemas Is Nothing Then
                ' The list is cached before Load is called on each schema, so a Load that reads
                ' Schemas again sees the same list instead of fetching it twice.
                _Schemas = GetSchemasInfo(DataSource)
                _Schemas.ForEach(Sub(sc) sc.Load(Me))
            End If

            Return _Schemas
        End Get
    End Property


    Private _AllTables As List(Of TableInfo)
    Function AllTables() As List(Of TableInfo)
        If _AllTables Is Nothing Then
            _AllTables = GetTablesInfo(DataSource)
            _AllTables.ForEach(Sub(t) t.Load(Me))
        End If

        Return _AllTables
    End Function


    Private _AllRoutines As List(Of RoutineInfo)
    Function AllRoutines() As List(Of RoutineInfo)
        If _AllRoutines Is Nothing Then _AllRoutines = GetRoutinesInfo(DataSource, Nothing)
        Return _AllRoutines
    End Function

    Private _AllIndexes As List(Of IndexInfo)
    Function AllIndexes() As List(Of IndexInfo)
        If _AllIndexes Is Nothing Then _AllIndexes = GetIndexesInfo(DataSource, Nothing, Nothing)
        Return _AllIndexes
    End Function

    Private _AllColumns As List(Of ColumnInfo)
    Function AllColumns() As List(Of ColumnInfo)
        If _AllColumns Is Nothing Then _AllColumns = GetColumnsInfo(DataSource, Nothing, Nothing)
        Return _AllColumns
    End Function

    Private _AllForeignKeys As List(Of ForeignKeyInfo)
    Function AllForeignKeys() As List(Of ForeignKeyInfo)
        If _AllForeignKeys Is Nothing Then _AllForeignKeys = GetForeignKeysInfo(DataSource, Nothing, Nothing)
        Return _AllForeignKeys
    End Function

    Private _AllConstraints As List(Of ConstraintInfo)
    Function AllConstraints() As List(Of ConstraintInfo)
        If _AllConstraints Is Nothing Then _AllConstraints = GetConstraintsInfo(DataSource, Nothing, Nothing)
        Return _AllConstraints
    End Function

    Function FindTable(id As IIdentifier) As TableInfo
        ' Calling this loads all tables if they are not loaded yet, and returns the first table
        ' whose name is equivalent to id, or Nothing.
        Return AllTables.Where(Function(t) t.Identifier.IsTableNameEquivalent(id)).FirstOrDefault
    End Function

End Class
