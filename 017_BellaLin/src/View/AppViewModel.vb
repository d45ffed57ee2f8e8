Imports System.ComponentModel
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace BellaLin.View

    ''' <summary>
    ''' The logic of a main window: the dashboard it shows, opening, creating, saving and closing it,
    ''' and the drops on the ribbon filters area.
    ''' </summary>
    Public Class AppViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private ReadOnly Window As MainWindow
        Private _Dashboard As Dashboard
        ''' <summary>
        ''' An error opening the file given at start; shown once the window is rendered.
        ''' </summary>
        Private InitialLoadException As Exception

        ''' <summary>
        ''' The window opens the dashboard file given (a local path or a localizator); Nothing or an
        ''' empty name gives an empty window.
        ''' </summary>
        Public Sub New(window As MainWindow, filename As String)
            Me.Window = window
            AddHandler window.CerrarArchivo, Sub() CloseDocument()
            If Not String.IsNullOrEmpty(filename) Then
                Try
                    _Dashboard = ReadDashboard(filename.ToFileLocation)
                Catch ex As Exception
                    InitialLoadException = ex
                End Try
            End If
        End Sub

        Public Sub New(window As MainWindow, dashboard As Dashboard)
            Me.Window = window
            AddHandler window.CerrarArchivo, Sub() CloseDocument()
            _Dashboard = dashboard
        End Sub

        Public Property Dashboard As Dashboard
            Get
                Return _Dashboard
            End Get
            Private Set(value As Dashboard)
                _Dashboard = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Dashboard)))
                SaveCommand.RaiseCanExecuteChanged()
            End Set
        End Property

        ''' <summary>
        ''' The recent dashboards of the user settings.
        ''' </summary>
        Public ReadOnly Property RecentFiles As IRecentFileCollection
            Get
                Return AnalysisUserProperties.Current?.RecentFiles
            End Get
        End Property

        Public ReadOnly Property SaveCommand As New Comando(Literals.Save, Sub() Save(), Function() Dashboard IsNot Nothing AndAlso Not GlobalViewModel.Singleton.ReadOnlyMode)
        Public ReadOnly Property OpenFileCommand As New Comando(Literals.Open, Sub() OpenFileDialog())
        Public ReadOnly Property OpenRecentFileCommand As New Comando(Sub(recent As RecentFile) OpenFile(recent?.Location), Function(recent) recent IsNot Nothing)

        ''' <summary>
        ''' Reads the dashboard of the file and records it as a recent file.
        ''' </summary>
        Private Shared Function ReadDashboard(location As FileLocation) As Dashboard
            Dim result = Dashboard.Abrir(New ReportDefinition(location))
            AnalysisUserProperties.Current?.RecentFiles.FindRecentFile(location, True)
            Return result
        End Function

        ''' <summary>
        ''' Shows the dashboard in this window, or in a new one when this one already has a dashboard.
        ''' </summary>
        Public Sub OpenDocument(newDashboard As Dashboard)
            If Dashboard Is Nothing Then
                Dashboard = newDashboard
            Else
                DirectCast(System.Windows.Application.Current, Application).AbrirNuevaMainWindow(newDashboard)
            End If
        End Sub

        ''' <summary>
        ''' Opens a dashboard file; a file already open in another window brings that window forward.
        ''' </summary>
        Public Sub OpenFile(location As ILocation)
            Dim file = TryCast(location, FileLocation)
            If file Is Nothing Then Return
            If DirectCast(System.Windows.Application.Current, Application).ActivaWindowExistente(file.Localizator) Then Return
            Try
                OpenDocument(ReadDashboard(file))
            Catch ex As Exception
                UserInteraction.Box(ex)
            End Try
        End Sub

        Private Sub OpenFileDialog()
            Dim file = DorsaVel.OpenFileDialog.SelectFile(New OpenFileDialogOptions With {.Title = Literals.Open, .Extensions = {FileExtensions.rep}})
            If file IsNot Nothing Then OpenFile(file.ToFileLocation)
        End Sub

        ''' <summary>
        ''' Saves the dashboard where it was read from, with the current layout.
        ''' </summary>
        Public Sub Save()
            Window.ComprobacionesPreviasGuardado()
            Dashboard.Save()
        End Sub

        ''' <summary>
        ''' Closes the dashboard of the window when it may be closed (the dashboard asks to save changes).
        ''' </summary>
        Public Sub CloseDocument()
            If Dashboard IsNot Nothing AndAlso Window.PermisoParaCerrar() Then Dashboard = Nothing
        End Sub

        Public Function GetDocumentInfo() As DocumentInfo
            Return If(Dashboard Is Nothing, Nothing, New AnalysisDocumentInfo(Dashboard))
        End Function

        Public Sub ShowInitialLoadExceptionIfExists()
            If InitialLoadException IsNot Nothing Then
                Dim ex = InitialLoadException
                InitialLoadException = Nothing
                UserInteraction.Box(ex)
            End If
        End Sub

        ''' <summary>
        ''' A catalog item dropped on the ribbon filters area becomes a filter of the selected report,
        ''' on its selected sheet.
        ''' </summary>
        Public Sub OnRibbonFiltersDrop(e As DragEventArgs)
            Dim rvm = Window.WindowContent?.SelectedReportViewModel
            If rvm IsNot Nothing AndAlso Not rvm.IsReadOnly AndAlso rvm.Predicates.AllowDrop(e) Then
                rvm.Predicates.DropItem(Nothing, e, rvm.SelectedSheetView?.Sheet)
            End If
        End Sub

    End Class

End Namespace
