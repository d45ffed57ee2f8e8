''' <summary>
''' Base exception for query errors, with an optional inner exception.
''' </summary>
<Serializable()>
Public Class QueryException
    Inherits SydadexException

    Public Sub New(message As String, Optional innerException As Exception = Nothing)
        MyBase.New(message, innerException)
    End Sub

End Class
