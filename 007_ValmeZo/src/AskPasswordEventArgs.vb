''' <summary>
''' Event data through which a handler supplies a password or cancels the request.
''' </summary>
Public Class AskPasswordEventArgs
    Inherits EventArgs
    Public Property Cancel As Boolean
    Public Property Password As String
End Class
