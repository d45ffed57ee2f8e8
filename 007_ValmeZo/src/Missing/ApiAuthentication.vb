''' <summary>
''' A security scheme of an API service, as OpenAPI writes it (API key or bearer token).
''' </summary>
Public MustInherit Class ApiAuthentication
End Class
