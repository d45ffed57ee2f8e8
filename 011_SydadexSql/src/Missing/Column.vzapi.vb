Partial Public Class Column

    ''' <summary>
    ''' A JSON item nested in this column (ValmeZo's JSON statements of the API relate its rows to each parent
    ''' row); Nothing for a plain column.
    ''' </summary>
    Public Property JsonData As IJsonStatement Implements ISydadexColumn.JsonData

End Class
