''' <summary>
''' Describes one y axis of a chart. Its id is "y" for the primary axis and "y2" otherwise. Whether
''' the scale starts at zero comes from BeginAtZero when it is set; otherwise it is true for bar,
''' stacked or area series and false for the rest. IsEmpty is true only while every public property
''' keeps its default: Name unset, Visible and GridVisible true, and the numeric limits unset.
''' </summary>
<Sql.SDL("Y AXIS")>
Public Class MeasureAxis
    Friend Const PrimaryAxisId = "y"
    Friend Const SecondaryAxisId = "y2"

    Public Property Name As String
    Public Property Visible As Boolean = True
    Public Property GridVisible As Boolean = True
    Friend IsPrimary As Boolean = True
    Public Property BeginAtZero As Boolean?
    Public Property Max As Double?
    Public Property Min As Double?
    Public Property [Step] As Double?

    Public Function Id() As String
        If Not IsPrimary Then Return SecondaryAxisId
        Return PrimaryAxisId
    End Function

    Public Function ShowZero(subType As ChartSerieSubtype) As Boolean
        Dim result As Boolean
        If BeginAtZero.HasValue Then
            result = BeginAtZero.Value
        ElseIf subType.SerieType = ChartSerieType.Bar Or subType.IsStacked Or subType.IsArea Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    Public Function IsEmpty() As Boolean
        Return Name Is Nothing AndAlso Visible AndAlso GridVisible AndAlso Not BeginAtZero.HasValue AndAlso Not Max.HasValue AndAlso Not Min.HasValue AndAlso Not [Step].HasValue
    End Function
End Class
