''' <summary>
''' Emits a single DROP LOGIN statement with the login name rendered for the config.
''' </summary>
Friend Class DropLoginStm
	Inherits SqlStm

	Sub New(name As Login)
		MyBase.New(InstructionType.DropLogin)
		Me.Login = name
	End Sub
	Private ReadOnly Login As Login

	Friend Overrides Function Code(config As Config) As SqlString
		Dim name = Me.Login.Code(config)
		Return $"DROP LOGIN {name}"
	End Function
End Class
