' MessageStyle: 011_SydadexSql/src/MessageStyle.vb (moved down from ValmeZo).
''' <summary>
''' How a workflow item waits for the one before it.
''' </summary>
Public Enum WaitMode
    Wait
    NoWait
    NoWaitGlobal
End Enum

''' <summary>
''' What a workflow does when an item fails. Continue is the short name of OnErrorContinue.
''' </summary>
Public Enum ErrorMode
    OnErrorStop
    OnErrorContinue
    [Continue] = OnErrorContinue
End Enum

''' <summary>
''' Shape of the data a data item returns.
''' </summary>
Public Enum DataItemType
    Scalar
    DataRow
    Array
    DataTable
    Dataset
    JsonObject
    JsonArrayValues
    JsonArrayText
    Json
    HttpResponse
    TextStatement
End Enum
