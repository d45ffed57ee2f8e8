' Adds one entry (MD5 hash, listed name, byte length) to the remote RELEASES file of the given
' release action, and throws when that action is in Msi mode.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Action: Update RELEASES
''' </summary>
Friend Class SquirrelUploadReleasesAction
	Inherits DeployAction

	Private ReadOnly Action As ReleaseProjectAction
	Private ReadOnly File As IO.FileInfo
	Private ReadOnly Name As String

	Public Sub New(action As ReleaseProjectAction, file As IO.FileInfo)
		' Lists the file under its own file name.
		Me.New(action, file, file.Name)
	End Sub

	Public Sub New(action As ReleaseProjectAction, file As IO.FileInfo, name As String)
		Me.Action = action
		Me.File = file
		Me.Name = name
	End Sub

	Protected Overrides Sub InvokeDeploy(engine As EngineContext)
		If Action.ReleaseMode <> ReleaseMode.Msi Then
			Dim Line = String.Format("{0} {1} {2}", File.Md5Hash(), Name, File.Length)

			'RELEASES is not versioned!!!
			Dim ReleasesFile = Action.RemoteReleasesFile
			Dim Text As New Text.StringBuilder
			' An initial release writes only the new line, dropping any earlier content.
			If Not Action.IsInitialRelease Then
				' Trimming trailing whitespace before AppendLine leaves exactly one line break
				' ahead of the new entry.
				Text.AppendLine(ReleasesFile.ReadAllText().TrimEndWhitespaces())
			End If
			Text.Append(Line)
			ReleasesFile.WritePublicText(Text.ToString)
		Else
			Throw New SydadexException(Language.Literals.TheReleaseFileIsOnlyUpdatedInDeployMsiAllUpperCase)
		End If
	End Sub

	Public Overrides ReadOnly Property ShortDescription As String
		Get
			Return "Update RELEASES"
		End Get
	End Property

End Class
