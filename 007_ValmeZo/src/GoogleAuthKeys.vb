''' <summary>
''' Holds a Google authentication client id and secret, tagged with an SDL attribute.
''' </summary>
<Sql.SDL("GOOGLE AUTH KEYS")>
Public Class GoogleAuthKeys
	Public Property ClientId() As String
	Public Property ClientSecret() As String

End Class
