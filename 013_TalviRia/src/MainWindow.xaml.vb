Imports System.Windows
Imports ValmeZo
Imports DorsaVel

Namespace View

    ''' <summary>
    ''' The server administration window: the server properties (address and its check, install directory and version,
    ''' log database, Google auth keys) and the site bindings, each with its properties, users and folder authorizations.
    ''' </summary>
    Partial Public Class MainWindow
        Inherits MainWindowBase

        Public Sub New()
            InitializeComponent()
            DataContext = New MainWindowViewModel(Me)
        End Sub

        Private ReadOnly Property ViewModel As MainWindowViewModel
            Get
                Return DataContext
            End Get
        End Property

        Private ReadOnly Property SelectedBinding As BindingConfiguration
            Get
                Return TryCast(ListBindings.SelectedItem, BindingConfiguration)
            End Get
        End Property

        Private Sub NewBinding_Click(sender As Object, e As RoutedEventArgs)
            Dim binding As New BindingConfiguration
            If PanelBindingConfiguration.Show(binding, True) Then ViewModel.Bindings.Add(binding)
        End Sub

        Private Sub EditBinding_Click(sender As Object, e As RoutedEventArgs)
            If SelectedBinding IsNot Nothing AndAlso PanelBindingConfiguration.Show(SelectedBinding, False) Then ListBindings.Items.Refresh()
        End Sub

        Private Sub DeleteBinding_Click(sender As Object, e As RoutedEventArgs)
            If SelectedBinding IsNot Nothing Then ViewModel.Bindings.Remove(SelectedBinding)
        End Sub

        ''' <summary>The rules of a folder of the selected site (the folder is chosen, starting at the install directory).</summary>
        Private Sub FolderAuthorizations_Click(sender As Object, e As RoutedEventArgs)
            If SelectedBinding Is Nothing Then Return
            Dim folder = SelectFolderDialog.SelectFolder(New SelectFolderDialogOptions With {.InitialDirectory = ViewModel.InstallDirectory, .CallingWindow = Me})
            If folder IsNot Nothing Then PanelAutorizacionesCarpeta.Show(folder.ToDirectoryLocation, SelectedBinding)
        End Sub

    End Class

End Namespace
