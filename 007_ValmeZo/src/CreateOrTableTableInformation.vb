' Carries which statement kind to emit, the target table, and optionally a query's columns cast to
' IColumn, which CreateTableBuilder consults for per-column and business-key constraints.
Imports System.ComponentModel
Imports Sydadex.Sql

Public Class CreateOrTableTableInformation
    Public Property CreateOrTableTableType As CreateOrTableTableType
    Public Property Table As IIdentifier
    Friend ReadOnly Columns As IEnumerable(Of IColumn)

    Public Sub New(type As CreateOrTableTableType, table As IIdentifier, query As ICronoConsulta)
        Me.CreateOrTableTableType = type
        Me.Table = table
        ' A Nothing query leaves Columns as Nothing; CreateTableBuilder reads it through
        ' EmptyIfNull.
        Me.Columns = query?.Columns.Cast(Of IColumn)()
    End Sub

End Class
