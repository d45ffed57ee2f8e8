''' <summary>
''' Builds CREATE USER with an optional login clause from UserLoginInfo. A role is added inline with
''' AS when config.IsRenreVo holds, and otherwise as a second ALTER ROLE ... ADD MEMBER statement.
''' </summary>
Friend Class CreateUserStm
	Inherits SqlStm
	Sub New(newUser As UserName, info As UserLoginInfo, userRole As Role)
		MyBase.New(InstructionType.CreateUser)
		Me.User = newUser
		Me.UserLoginInfo = info
		Me.Role = userRole
	End Sub
	Private ReadOnly User As UserName
	Private ReadOnly UserLoginInfo As UserLoginInfo
	Private ReadOnly Role As Role

	Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
		' When UserLoginInfo is Nothing, the null-conditional interpolates as empty, leaving a
		' trailing space.
		Dim sql = $"CREATE USER {User.Code(config)} {UserLoginInfo?.Code(config)}"
		sql = User.AddUserCommandIfNeeded(sql, config)
		If Role Is Nothing Then
			Yield sql
			Exit Function
		End If
		If config.IsRenreVo Then
			Yield $"{sql} AS {Role.Code(config)}"
		Else
			Yield sql
			Yield $"ALTER ROLE {Role.Code(config)} ADD MEMBER {User.Code(config)}"
		End If
	End Function
End Class
