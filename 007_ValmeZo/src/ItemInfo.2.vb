' Fills a metadata object from a DataRow. For each value of the enum T that is also a column in
' the row, the cell is converted to the type of the property with the same name and stored in it.
' Null cells, missing columns and missing properties are skipped, and the row is kept for later
' use.
Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql
Imports System.Text.Json.Serialization

Public MustInherit Class ItemInfo(Of T)

    <JsonIgnore>
    Public Property DbInfo As DbInfo

    Friend ReadOnly Row As DataRow

    Public Sub New(row As DataRow)
        Me.Row = row
        If row IsNot Nothing Then
            For Each item In GetEnumValues(Of T)()
                Dim name = item.ToString
                If row.ContainsColumn(name) Then
                    Dim prop = Me.GetType.GetPropertyByName(name)
                    If Not row.IsNull(name) And prop IsNot Nothing Then
                        Dim value = prop.PropertyType.CreateFrom(row(name), Nothing)
                        prop.SetValue(Me, value)
                    End If
                End If
            Next
        End If
    End Sub

End Class
