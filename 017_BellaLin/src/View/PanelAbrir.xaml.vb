Imports ValmeZo
Imports DorsaVel

Namespace BellaLin.View

''' <summary>
''' Backstage panel that opens a dashboard file, from a dialog or from the recent files, through the
''' window's <see cref="AppViewModel"/>.
''' </summary>
Public Class PanelAbrir
	Inherits Wpf.Controls.PanelArchivo

	Sub New()
		InitializeComponent()
	End Sub

	Sub EstablecerDataContext(viewModel As AppViewModel)
		DataContext = viewModel
	End Sub

End Class
End Namespace
