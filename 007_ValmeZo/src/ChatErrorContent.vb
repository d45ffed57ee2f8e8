''' <summary>
''' Replaces a failed query, keeping the error and the query's fenced text; RawText reports ERROR.
''' </summary>
Public Class ChatErrorContent
    Inherits ChatContent
    Public Property [Error] As ApiError
    Public Property RawResponse As String
    Public Overrides Function RawText() As String
        Return "ERROR"
    End Function
End Class
