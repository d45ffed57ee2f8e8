' WebClient that applies a timeout in milliseconds to each request it creates.
Imports System.Net

Friend Class WebClientWithTimeout
  Inherits WebClient

  Private Timeout As Integer

  Public Sub New(msTimeout As Integer)
    Timeout = msTimeout
  End Sub

  Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
    Dim request = MyBase.GetWebRequest(address)
    ' Zero keeps the request's default timeout instead of setting zero.
    If Timeout <> 0 Then
      request.Timeout = Timeout
    End If
    Return request
  End Function

End Class
