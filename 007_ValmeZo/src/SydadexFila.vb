' Exposes a DataRow to late binding, so row.Column reads a column value, and a missing column or a
' DBNull gives Nothing; no binder error is raised.
Imports System.Dynamic

Public Class SydadexFila
    Inherits DynamicObject

    Public Row As DataRow

    Public Sub New(ByVal row As DataRow)
        Me.Row = row
    End Sub

    Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
        result = Nothing
        If Row.Table.Columns.Contains(binder.Name) AndAlso Not Row.IsNull(binder.Name) Then
            result = Row(binder.Name)
        End If
        Return True
    End Function

End Class
