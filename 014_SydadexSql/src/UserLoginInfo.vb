''' <summary>
''' Renders the login clause of a user statement. A WITH option list flattened to one line takes
''' precedence, then FOR LOGIN; with neither set, it yields WITHOUT LOGIN.
''' </summary>
Friend Class UserLoginInfo
	Inherits ScriptNode
	Property Login As Login
	Property AssignmentLists As AssignmentList
	Sub New(loginName As Login)
		Me.Login = loginName
	End Sub
	Sub New(items As AssignmentList)
		AssignmentLists = items
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		If AssignmentLists IsNot Nothing Then
			Dim sql = $"WITH {AssignmentLists.Code(config)}"
			sql = sql.EnUnaLinea
			Return sql
		Else
			If Me.Login IsNot Nothing Then
				Return $"FOR LOGIN {Me.Login.Code(config)}"
			Else
				Return "WITHOUT LOGIN"
			End If
		End If
	End Function
End Class
