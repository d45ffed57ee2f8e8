' Runs one-off configuration upgrades at startup. Upgrade currently only registers a demo server
' when none are configured.
Imports Sydadex.Sql

Public MustInherit Class UpgradeProcedures
	Implements IStatic

	Protected Sub New()
	End Sub

	Public Shared Sub Upgrade()
		CreateDemoRegisteredServerIfNeeded()
	End Sub

	Private Shared Sub CreateDemoRegisteredServerIfNeeded()
		' Runs only when the server list is empty. The list is replaced and saved only if a demo
		' server is actually available.
		If Config.Common.Servers.IsNullOrEmpty Then
			Dim server = DocumentServer.DemoServer()
			If server IsNot Nothing Then
				Config.Common.Servers = {server}
				Config.Common.Save()
			End If
		End If
	End Sub

	Private Shared Sub MakeObsolete(ByVal file As IO.FileInfo)
		If file.Exists Then
			file.RenameFile(file.Name & ".borrame")
		End If
	End Sub

End Class
