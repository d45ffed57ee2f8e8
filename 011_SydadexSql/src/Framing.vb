''' <summary>
''' Produces the whole frame clause of an OVER window. Rows and Range put their keyword before the
''' FrameRange text. AllRows, PreviousRows, NextRow and PreviousRow emit fixed ROWS clauses and
''' never read Range, so Range may be Nothing for them.
''' </summary>
Class Framing
    Public Sub New(Type As FrameType, Range As FrameRange)
        Me.Type = Type
        Me.Range = Range
    End Sub

    Private Type As FrameType

    Private Range As FrameRange

    Function Code(config As Config) As String
        Select Case Me.Type
            Case FrameType.Rows
                Return "ROWS " & Me.Range.Code(config)
            Case FrameType.Range
                Return "RANGE " & Me.Range.Code(config)
            Case FrameType.AllRows
                Return "ROWS BETWEEN UNBOUNDED PRECEDING AND UNBOUNDED FOLLOWING"
            Case FrameType.PreviousRows
                Return "ROWS BETWEEN UNBOUNDED PRECEDING AND CURRENT ROW"
            Case FrameType.NextRow
                ' NextRow frames exactly the single following row, since both ends are "1
                ' FOLLOWING".
                Return "ROWS BETWEEN 1 FOLLOWING AND 1 FOLLOWING"
            Case FrameType.PreviousRow
                Return "ROWS BETWEEN 1 PRECEDING AND 1 PRECEDING"
            Case Else
                Throw New System.NotImplementedException
        End Select
    End Function
End Class
