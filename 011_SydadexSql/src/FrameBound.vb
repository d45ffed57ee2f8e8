''' <summary>
''' Renders one window-frame bound as SQL text, picking a fixed keyword or an offset count by
''' FrameType. Preceding and Following put the stored Row before the keyword, so Preceding with Row
''' 3 yields "3 PRECEDING". Any other FrameType value throws QueryException.
''' </summary>
Class FrameBound
    Inherits ScriptNode

    Friend Property FrameType As FrameBoundType

    Private Row As Integer

    ''' <summary>
    ''' Row defaults to -1 when omitted and is only read for Preceding and Following.
    ''' </summary>
    Public Sub New(Type As FrameBoundType, Optional Row As Integer = -1)
        Me.FrameType = Type
        Me.Row = Row
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString
        If Me.FrameType = FrameBoundType.UnboundedPreceding Then
            Return "UNBOUNDED PRECEDING"
        ElseIf Me.FrameType = FrameBoundType.Preceding Then
            Return Me.Row & " PRECEDING"
        ElseIf Me.FrameType = FrameBoundType.CurrentRow Then
            Return "CURRENT ROW"
        ElseIf Me.FrameType = FrameBoundType.Following Then
            Return Me.Row & " FOLLOWING"

        ElseIf Me.FrameType = FrameBoundType.UnboundedFollowing Then
            Return "UNBOUNDED FOLLOWING"
        Else
            Throw New QueryException("Rango de FRAME desconocido")
        End If
    End Function
End Class
