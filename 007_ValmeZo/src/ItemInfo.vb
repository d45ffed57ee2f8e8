' Base class for metadata objects built from a DataRow. Each non-null cell is copied into the
' property found under the camel-cased column name, after conversion with CreateFrom. The source
' row is kept in Row.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public MustInherit Class ItemInfo

  <JsonIgnore>
  Public Property DbInfo As DbInfo
  Friend ReadOnly Row As DataRow
  Public Sub New(row As DataRow)
    Me.Row = row
    ' A null row leaves every property at its default, but Row is still assigned.
    If row Is Nothing Then Return

    For Each column In row.Table.DataColumns
      Dim columnName As String = column.ColumnName
      Dim prop = Me.GetType.GetPropertyByName(columnName.ToCamelCase)
      ' Columns with no matching property, and null cells, are skipped, so those properties keep
      ' their defaults.
      If prop Is Nothing OrElse
        row.IsNull(columnName) Then Continue For
      Dim columnValueRaw As Object = row(column)
      ' Conversion runs outside the Try, so only setter failures are rethrown as
      ' SydadexException.
      Dim columnValue = prop.PropertyType.CreateFrom(columnValueRaw, Nothing)
      Try
        prop.SetValue(Me, columnValue)
      Catch ex As Exception
        Throw New SydadexException(
          String.Format(ValmeZo.Language.Literals.FailedToSetPropertyParameterBetweenQuotesParameter,
            prop.Name, prop.DeclaringType.ToString))
      End Try
    Next
  End Sub

End Class
