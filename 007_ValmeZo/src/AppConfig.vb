''' <summary>
''' Application settings: a token, API service bindings and an optional management port.
''' </summary>
Public Class AppConfig
  Public Property GithubToken As String
  Public Property Bindings As IEnumerable(Of ApiServiceBinding)

  Public Property ManagementPort As Integer?

End Class
