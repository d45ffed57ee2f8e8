' A new-file panel whose command lets the user pick a catalog, closes the current file, and then
' queues the creation and opening of a new dashboard through SessionInformation.
Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Reports

Namespace BellaLin.View

Public Class PanelNuevo
	Inherits Wpf.Controls.PanelArchivo

	Private CurrentViewModel As AppViewModel

	Sub New()
		InitializeComponent()
	End Sub

	Sub EstablecerDataContext(viewModel As AppViewModel)
		CurrentViewModel = viewModel
		' The view model is kept for the later open step, because the DataContext is a Wpf.Clon of
		' the panel, not the view model.
		DataContext = New Wpf.Clon(Me)
	End Sub

	Public Property NewDashboardCommand As New Wpf.Comando(AddressOf NewDashboard)

	Sub NewDashboard()
		Dim dialog As New PanelSeleccionCatalogo()
		' Nothing happens unless the catalog dialog returns True.
		If VentanaBase.MostrarVentana(dialog) Then
			RaiseCerrarArchivo()
			' The steps are nested: the dashboard is built inside "NewDocument", and only then is
			' "OpenDashboard" added to open it. WaitIdle is called on the result of the outer Add.
			SessionInformation.Add("NewDocument",
				Sub()
					Dim createdDashboard As New Dashboard(dialog.CatalogDefinitionSeleccionado, dialog)
					SessionInformation.Add("OpenDashboard",
						Sub()
							CurrentViewModel.OpenDocument(createdDashboard)
						End Sub
					)

				End Sub
			).WaitIdle()
		End If
	End Sub

End Class
End Namespace
