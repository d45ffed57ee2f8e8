' Small chart settings objects for the header, legend and X axis, each of which can report whether
' it is empty or give a resolved value.
Imports Sydadex.Sql

<SDL("HEADER")>
Public Class ChartHeader

    Public Property Title As String
    Public Property Subtitle As String

    Public Property FontSize As Integer?

    Public Function IsEmpty() As Boolean
        Return Title.IsNullOrEmpty AndAlso Subtitle.IsNullOrEmpty
    End Function
End Class

<SDL("LEGEND", SerializationModes.NoDefaultProperties)>
Public Class ChartLegend
    Public Property Visible As Boolean = True
    Public Property Position As ItemFullPosition?

    Public Function FullPosition() As ItemFullPosition
        ' A missing Position falls back to RightTop.
        Return Position.IfIsNull(New ItemFullPosition?(ItemFullPosition.RightTop)).Value
    End Function
End Class

<SDL("X AXIS")>
Public Class ArgumentAxis
    Public Property Name As String
    Public Property Visible As Boolean = True
    Public Property GridVisible As Boolean = True

    Public Function IsEmpty() As Boolean
        ' Empty means no name and both visibility flags still at their default True.
        Return Name.IsNullOrEmpty AndAlso Visible AndAlso GridVisible
    End Function

End Class
