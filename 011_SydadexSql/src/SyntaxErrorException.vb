Public Class SyntaxErrorException
    Inherits QueryException

    Public ReadOnly ErrorMessage As String

    Public ReadOnly ErrorLocation As Location

    Friend Sub New(msg As String, errorLocation As Location)
        ' Message carries a "Line n:" prefix. ErrorMessage keeps the bare text for callers that
        ' add their own location.
        MyBase.New($"Line {errorLocation.LineNumber}: {msg}")
        ErrorMessage = msg
        Me.ErrorLocation = errorLocation
    End Sub

End Class
