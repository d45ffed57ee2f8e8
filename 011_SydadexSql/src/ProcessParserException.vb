''' <summary>
''' Parser error that takes its line number from a Line, with an optional cause.
''' </summary>
Friend Class ProcessParserException
    Inherits CompactedParserException

    Public Sub New(msg As String, line As Line, Optional ex As Exception = Nothing)
        MyBase.New(msg, line.LineNumber, ex)
    End Sub

End Class
