Imports System.IO
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View

''' <summary>
''' Backstage panel that opens an ETL project: its .etlproj file chosen in a dialog, or a recent
''' project of the user settings.
''' </summary>
Partial Public Class PanelAbrir

	Private App As App

	Sub New()
		InitializeComponent()
		OpenProjectCommand = New Comando(Literals.OpenProject, Sub() OpenProjectDialog())
		' The second lambda disables the command when no recent file is passed.
		OpenRecentProjectCommand = New Comando(Sub(recent As RecentFile) OpenProject(recent?.Location?.Localizator.TryToDirectoryInfo), Function(recent) recent IsNot Nothing)
	End Sub

	''' <summary>
	''' OpenProject calls through App, so this must run before either command is used.
	''' </summary>
	Sub EstablecerDataContext(app As App)
		Me.App = app
		DataContext = Me
	End Sub

	Public ReadOnly Property OpenProjectCommand As Comando
	Public ReadOnly Property OpenRecentProjectCommand As Comando

	Public ReadOnly Property RecentFiles As IRecentFileCollection
		Get
			Return Application.UserProperties?.RecentFiles
		End Get
	End Property

	Private Sub OpenProjectDialog()
		Dim file = DorsaVel.OpenFileDialog.SelectFile(New OpenFileDialogOptions With {.Title = Literals.OpenProject, .Extensions = {FileExtensions.etlproj}})
		If file IsNot Nothing Then OpenProject(file.Directory)
	End Sub

	Private Sub OpenProject(dir As DirectoryInfo)
		If dir Is Nothing Then Return
		Try
			App.AbrirProyecto(dir)
		Catch ex As Exception
			UserInteraction.Box(ex)
		End Try
	End Sub

End Class
End Namespace
