Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IColumnBase
    Property [Alias] As String
    Property Format As IFormat
    Property IsMeasure As Boolean
    Property AggregationFunction As AggregationTypes
    ReadOnly Property HasListOfValues As Boolean
End Interface
