' Lets late-bound code read a DataRow's columns as properties by name.
Imports System.Dynamic

Partial Public Class SydadexFila : Inherits DynamicObject
    Public Sub New(row As DataRow)
        Me.Row = row
    End Sub

    Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
        result = Nothing

        ' Unknown columns and DBNull both give Nothing, and always returning True stops unknown
        ' names from throwing.
        If Me.Row.Table.Columns.Contains(binder.Name) AndAlso Not Me.Row.IsNull(binder.Name) Then
            result = Me.Row(binder.Name)
        End If

        Return True
    End Function

End Class
