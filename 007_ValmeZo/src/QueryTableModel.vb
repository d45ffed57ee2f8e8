' Table model backed by a Query object. The target name defaults to the query's name. Columns come
' either from running the query's SQL against the model's data source or, when the action has no
' data source for it, from the query's own column definitions. In both cases the key flags are
' then taken from the query.
Imports System.Collections.Generic
Imports System.Linq
Imports Sydadex.Sql

<SDL("QUERY TABLE MODEL")>
Public Class QueryTableModel : Inherits TableModel
    Public Property Query As Query

    Private _TargetTableName As String

    ''' <summary>
    ''' Any value assigned explicitly wins; while the backing field is Nothing, the query's name is
    ''' used instead, and assigning Nothing brings that fallback back.
    ''' </summary>
    Public Overrides Property TargetTableName As String
        Get
            Return If(_TargetTableName Is Nothing, Query?.Name, _TargetTableName)
        End Get
        Set(value As String)
            _TargetTableName = value
        End Set
    End Property


    Public Overrides Function GetRenreVo() As String
        Return Query.RenreVo
    End Function

    Public Overrides Function SourceColumns(action As BulkAction) As IEnumerable(Of ColumnInfo)
        Dim local = IsLocal(action)
        Dim queryColumns = Query?.Columns.EmptyIfNull
        ' Aliases of the query columns marked as keys; these later decide IsPk for every returned
        ' column.
        Dim pks As List(Of String) = queryColumns.Where(Function(c) c.IsKey).Select(Function(c) c.Alias).ToList

        Dim columnList As New List(Of ColumnInfo)

        ' Local means a data source exists, so the base class runs the SQL there; otherwise the
        ' columns are built from the query definition.
        If local Then
            columnList.AddRange(MyBase.SourceColumns(action))
        Else
            columnList.AddRange(queryColumns.Select(Function(c) New ColumnInfo(c)))
        End If

        ' Overwrites any IsPk the data source reported; matching is by name, ignoring case.
        ' Example: key alias "ID" makes a column named "id" a key, and all other columns non-keys.
        For Each col In columnList
            col.IsPk = pks.ContainsInsensitive(col.Name)
        Next

        Return columnList
    End Function

    Public Overrides Function IsLocal(model As BulkAction)
        ' Local exactly when the action can supply a data source for this model.
        Return model.GetDataSource(Me) IsNot Nothing
    End Function

End Class
