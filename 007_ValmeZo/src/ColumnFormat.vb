''' <summary>
''' Copies a DataColumn's type name, display format, right alignment and measure flag. DisplayFormat
''' is Nothing when the column has no DefaultFormat.
''' </summary>
Public Class ColumnFormat
    Public Property DataType As String
    Public Property DisplayFormat As String
    Public Property AlignRight As Boolean
    Public Property IsMeasure As Boolean

    Public Sub New(dc As DataColumn)
        DataType = dc.DataType.Name
        DisplayFormat = dc.DefaultFormat?.DisplayFormat
        AlignRight = dc.AlignRight
        IsMeasure = dc.IsMeasure
    End Sub
End Class
