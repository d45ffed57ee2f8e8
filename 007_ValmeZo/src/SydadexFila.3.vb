' Lets late-bound code read the columns of a DataRow as dynamic members by name.
Imports System.Dynamic

Partial Public Class SydadexFila
    Inherits DynamicObject

    Public Sub New(row As DataRow)
        Me.Row = row
    End Sub

    Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
        result = Nothing
        ' Unknown column names and DBNull both yield Nothing, and returning True means no binder
        ' error is raised.
        If Row.Table.Columns.Contains(binder.Name) AndAlso Not Row.IsNull(binder.Name) Then
            result = Row(binder.Name)
        End If
        Return True
    End Function
End Class
