' For each value of enum T, copies the same-named DataRow column into the same-named property when
' both exist and the value isn't DBNull.
Imports Sydadex.Sql

Public MustInherit Class ItemMetadata(Of T)

    Public Sub New(row As DataRow)

        For Each enumVal In CoreModule.GetEnumValues(Of T)()

            Dim colName As String = enumVal.ToString()

            If row.ContainsColumn(colName) Then
                Dim pi = Me.GetType().GetPropertyByName(colName)
                If Not row.IsNull(colName) And pi IsNot Nothing Then
                    ' The value is assigned as is, so its type must match the property's.
                    pi.SetValue(Me, row(colName))
                End If
            End If

        Next

    End Sub

End Class
