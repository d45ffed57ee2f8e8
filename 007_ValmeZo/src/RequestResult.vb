''' <summary>
''' Plain data object carrying a request's result data and message.
''' </summary>
Public Class RequestResult
    Implements IRequestResult
    Public Property Data As Object Implements IRequestResult.Data
    Public Property Message As String Implements IRequestResult.Message
End Class
