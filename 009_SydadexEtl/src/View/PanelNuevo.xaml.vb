Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel

Namespace Sydadex.Etl.View

''' <summary>
''' Backstage panel that creates a new ETL project (<see cref="PanelNewProject"/>) and opens it.
''' </summary>
Partial Public Class PanelNuevo

	Private App As App

	Sub New()
		InitializeComponent()
		NewProjectCommand = New Comando(Literals.NewProject, Sub() NewProject())
	End Sub

	Sub EstablecerDataContext(app As App)
		Me.App = app
		DataContext = Me
	End Sub

	Public ReadOnly Property NewProjectCommand As Comando

	Private Sub NewProject()
		Dim dir = PanelNewProject.Show()
		If dir Is Nothing Then Return
		Try
			App.AbrirProyecto(dir)
		Catch ex As Exception
			UserInteraction.Box(ex)
		End Try
	End Sub

End Class
End Namespace
