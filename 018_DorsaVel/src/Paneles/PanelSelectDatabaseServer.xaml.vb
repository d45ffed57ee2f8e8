' Dialog for picking a database server name. Show opens it on the given name and returns the
' chosen name, or the original one when the window is not accepted. On load it reuses the list
' cached in the shared LastServerList and queries servers only when that cache is empty. The
' refresh command re-runs the query while the button shows a loading state.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Controls
Imports System.Windows
Imports System.Windows.Media

Namespace Paneles
Public Class PanelSelectDatabaseServer
	Inherits PanelBase
	Public Property IsUpdatingServerList As Boolean
	Public Property UpdateImage As ImageSource
	Public Property UpdateText As String
	Public Property AvailableServers As IEnumerable(Of String)
	Public Property SelectedServer As String

	Private Sub New(server As String)
		MyBase.New(ValmeZo.Language.Literals.Server)

		UpdateText = ValmeZo.Language.Literals.Update
		UpdateImage = Recursos.BitmapImage("/Resources/img/32x32/refresh.png")

		SelectedServer = server
		InitializeComponent()

		DataContext = New Clon(Me)

		StartSize = New Size(275, 400)
		AcceptIconVisible = False

		CerrarSinPreguntar = True
	End Sub

	Private Sub OnLoaded() Handles Me.Loaded
		If LastServerList.IsNullOrEmpty Then
			UpdateServersList()
		Else
			AvailableServers = LastServerList
			NotifySomePropertiesMightHaveChanged()
		End If
	End Sub

	''' <summary>
	''' Disabled while a refresh runs, so two queries cannot overlap.
	''' </summary>
	Public Property UpdateServersListCommand As New Comando(
	 Sub()
		 UpdateServersList()
	 End Sub,
	 Function() Not IsUpdatingServerList
	 )

	Friend Shared LastServerList As IEnumerable(Of String)

	Public Shared Function Show(server As String) As String
		Dim s As New PanelSelectDatabaseServer(server)
		If VentanaBase.MostrarVentana(s) Then
			Return s.SelectedServer
		Else
			Return server
		End If
	End Function

	''' <summary>
	''' Marks the refresh as busy and awaits the server query run through the Clon data context. It
	''' then stores the names both for this dialog and in the shared cache, restores the button and
	''' notifies the view.
	''' </summary>
	Public Async Sub UpdateServersList()
		IsUpdatingServerList = True
		UpdateImage = ImagenesAnimadas.LoadingAnimado
		UpdateText = ValmeZo.Language.Literals.UpdatingElipsis

		Dim servers As IEnumerable(Of String) = Nothing

		Await DirectCast(DataContext, Clon).RunTask(
		 Sub()
			 servers = ServersInfo.TryGetAll().Select(Function(s) s.FullName).ToList
		 End Sub)

		AvailableServers = servers
		LastServerList = servers
		UpdateImage = Recursos.BitmapImage("/Resources/img/32x32/refresh.png")
		UpdateText = ValmeZo.Language.Literals.Update
		IsUpdatingServerList = False

		NotifySomePropertiesMightHaveChanged()
	End Sub

End Class
End Namespace
