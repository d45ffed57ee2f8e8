''' <summary>
''' Emits DROP USER and lets UserName.AddUserCommandIfNeeded adjust the text for the config, as
''' CreateUserStm does.
''' </summary>
Friend Class DropUserStm
	Inherits SqlStm
	Sub New(name As UserName)
		MyBase.New(InstructionType.DropUser)
		Me.User = name
	End Sub
	Private ReadOnly User As UserName

	Friend Overrides Function Code(config As Config) As SqlString
		Dim sql = $"DROP USER {Me.User.Code(config)}"
		Return Me.User.AddUserCommandIfNeeded(sql, config)
	End Function
End Class
