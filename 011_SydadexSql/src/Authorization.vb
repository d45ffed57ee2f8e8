''' <summary>
''' Carries a user name and access level; the name constructor grants Read access, while the empty
''' constructor leaves both at their defaults.
''' </summary>
Public Class Authorization
	Implements IAuthorization

	Public Property UserName() As String Implements IAuthorization.UserName
	Public Property Access() As AccessType Implements IAuthorization.Access

	Public Sub New()
	End Sub
	Public Sub New(name As String)
		Me.UserName = name
		Me.Access = AccessType.Read
	End Sub
End Class
