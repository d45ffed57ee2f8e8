''' <summary>
''' Frame extents are built from FrameBound nodes: FrameRangeStart holds a single starting bound and
''' FrameRangeBetween holds two. Both emit only the extent text, and Framing puts the ROWS or RANGE
''' keyword in front of it.
''' </summary>
MustInherit Class FrameRange
    Inherits ScriptNode

End Class

Class FrameRangeStart
    Inherits FrameRange

    Private Start As FrameBound

    Sub New(Start As FrameBound)
        Me.Start = Start
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString

        Dim SqlStart = Me.Start.Code(config)

        ' When config.IsSql is false, the single bound is returned as written, with no BETWEEN
        ' expansion.
        If Not config.IsSql Then
            Return SqlStart
        End If

        Select Case Me.Start.FrameType
            Case FrameBoundType.UnboundedPreceding, FrameBoundType.Preceding
                Return $"BETWEEN {Me.Start} AND CURRENT ROW"

            Case FrameBoundType.CurrentRow
                Return SqlStart

            Case FrameBoundType.Following, FrameBoundType.UnboundedFollowing
                Return $"BETWEEN CURRENT ROW AND {Me.Start}"

        End Select

        Return SqlStart
    End Function
End Class

Class FrameRangeBetween
    Inherits FrameRange


    Public Sub New(Lower As FrameBound, Upper As FrameBound)
        Me.Lower = Lower
        Me.Upper = Upper
    End Sub

    Private Lower As FrameBound
    Private Upper As FrameBound

    Friend Overrides Function Code(config As Config) As SqlString
        ' Lower and Upper are rendered in that order, with no check that Lower comes first.
        Return $"BETWEEN {Lower.Code(config)} AND {Upper.Code(config)}"
    End Function
End Class
