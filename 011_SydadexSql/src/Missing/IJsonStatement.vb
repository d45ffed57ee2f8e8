''' <summary>
''' A statement whose result is written as JSON (an API endpoint's Response or PayloadSchema, EXECUTE JSON):
''' one data item, or a data set of named items (DataItemType Dataset).
''' </summary>
Public Interface IJsonStatement
    Property Name As String
    Property DataItemType As DataItemType
End Interface

''' <summary>
''' Named data items written as the properties of one JSON object.
''' </summary>
Public Interface IJsonDataSet
    Inherits IJsonStatement
    ReadOnly Property JsonItems As IEnumerable(Of IJsonDataItem)
End Interface
