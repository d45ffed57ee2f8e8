' Describes a top-N row filter and renders it as clause text. The clause is TOP with the limit,
' optionally PERCENT, and optionally OVER with PARTITION BY and ORDER BY parts. Column renames are
' applied to the grouping and ordering columns so the filter follows schema changes.
Imports System.Collections.Generic
Imports Sydadex.Sql

<Sql.SDL("TOP FILTER")>
<Sql.DontSerializeDefaultProperties()>
Public Class TopFilter

    <Sql.DontSerializeEmpty>
    Public Property Name As String

    Public Property IsEnabled As Boolean

    Public Property Limit As Integer

    Public Property IsPercent As Boolean

    <Sql.DontSerializeEmpty>
    Public Property OrderBy As IEnumerable(Of IColumnOrder)

    <Sql.DontSerializeEmpty()>
    Public Property GroupBy As IEnumerable(Of String)

    ''' <summary>
    ''' GroupBy is rebuilt as a new list, while OrderBy entries are changed in place on the existing
    ''' column objects.
    ''' </summary>
    Public Sub ReplaceColumnName(oldName As String, newName As String)
        If GroupBy.IsNotNullOrEmpty Then
            GroupBy = GroupBy.Select(Function(colName) If(colName = oldName, newName, colName)).ToList
        End If
        If OrderBy.IsNotNullOrEmpty Then
            For Each col In OrderBy
                If col.ColumnName = oldName Then
                    col.ColumnName = newName
                End If
            Next
        End If
    End Sub


    Public Function RenreVo() As String
        If Not IsEnabled Then
            ' A disabled filter renders as an empty string, whatever its other settings are.
            Return String.Empty
        End If

        ' Example: Limit 10, IsPercent, GroupBy g and OrderBy o Desc give "TOP 10 PERCENT OVER
        ' (PARTITION BY g ORDER BY o DESC)", where g and o are the column names after
        ' EncorchetaSiToca.
        Dim un As New List(Of String)
        un.Add($"TOP {Limit}".NoTranslate)
        If IsPercent Then
            un.Add($"PERCENT".NoTranslate)
        End If

        Dim uds As New List(Of String)
        If Not GroupBy.IsNullOrEmpty Then
            Dim gps = GroupBy.EmptyIfNull.Select(Function(colName) colName.EncorchetaSiToca).ToList
            uds.Add($"PARTITION BY {gps.JoinComma}".NoTranslate)
        End If
        If Not OrderBy.IsNullOrEmpty Then
            Dim ordrs = OrderBy.EmptyIfNull.Select(Function(colMode) OrderByClause(colMode.ColumnName, colMode.OrderMode)).ToList
            uds.Add($"ORDER BY {ordrs.JoinComma}".NoTranslate)
        End If
        ' OVER is emitted only when there is at least one grouping or ordering column.
        If Not uds.IsEmpty Then
            un.Add($"OVER ({uds.JoinSpace})".NoTranslate)
        End If
        Return un.JoinSpace
    End Function

    Public Function IsAnyPropertyAssigned() As Boolean
        ' True when any setting differs from its default; Name is not taken into account.
        Return IsEnabled OrElse IsPercent OrElse Limit > 0 OrElse GroupBy.IsNotNullOrEmpty OrElse OrderBy.IsNotNullOrEmpty
    End Function

    Public Shared Function OrderByClause(ByVal colName As String, ByVal mode As OrderMode) As String
        ' Only Desc appends DESC; every other mode gives the bare column name.
        If mode = OrderMode.Desc Then
            Return $"{colName.EncorchetaSiToca} DESC".NoTranslate()
        Else
            Return colName.EncorchetaSiToca()
        End If
    End Function
End Class
