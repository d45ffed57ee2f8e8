''' <summary>
''' A table column with Name and Guid, plus a NoSerialize link back to its table.
''' </summary>
<SDL("TABLE COLUMN", SerializationModes.InOneLine)>
Public Interface ITableColumn

<NoSerialize>
Property Table  As ITable

Property Name As String
Property Guid As String
End Interface
