' Base for DevExpress widgets. GetContent emits an empty div whose id matches the one the subclass
' scripts look up. DxDataSource turns DataTable rows into a list of dictionaries ready for JSON
' serialization.
Imports System.Data
Imports System.Xml.Linq
Imports Sydadex.Sql

Public MustInherit Class DxDisplay
    Inherits HtmlDisplay

    Public Overrides Function GetContent() As XElement
        Dim ret As XElement = New XElement(XName.Get("div"), "")
        ret.AddAttribute("id", Me.Id)
        Return ret
    End Function

    Protected Function DxDataSource() As List(Of Dictionary(Of String, Object))
        Dim dt = Me.DataTable
        Dim rowsCollection = New List(Of Dictionary(Of String, Object))()
        Dim rowCount = 0
        Dim primerColum = dt.DataColumns.First
        Dim pkeyColums = primerColum
        For Each dr In dt.DataRows
            rowsCollection.Add(Me.CreateImprovedDataRow(rowCount, dr))
            rowCount += 1
        Next
        Return rowsCollection
    End Function

    Private Function CreateImprovedDataRow(key As Integer, row As DataRow) As Dictionary(Of String, Object)
        Dim newDictionary = New Dictionary(Of String, Object)()
        ' _Key holds the zero-based row position, so each row has a distinct key; a column also
        ' named _Key would make Add throw on the duplicate key.
        newDictionary.Add("_Key", key)
        For Each dc In row.Table.DataColumns
            Dim rawValue = row(dc)
            ' DBNull is replaced with Nothing so database nulls reach the serializer as Nothing.
            If (rawValue Is DBNull.Value) Then rawValue = Nothing
            newDictionary.Add(dc.ColumnName, rawValue)
        Next
        Return newDictionary
    End Function

End Class
