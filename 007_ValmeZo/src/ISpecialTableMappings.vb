' Maps a schema-qualified table to string pairs that define its columns.
Imports System.Collections.Generic

Public Interface ISpecialTableMappings
    Property SchemaName As String
    Property TableName As String

    Function ColumnsDefinitions() As IEnumerable(Of (String,String))
End Interface
