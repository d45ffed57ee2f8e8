''' <summary>
''' Error for a cross join problem; it passes the given text straight to SydadexException.
''' </summary>
Public Class CrossJoinException
    Inherits SydadexException
    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub

End Class
