' Shows a window listing execution requests that are not archived, each wrapped in a row view
' model that reads its values live from the request. The panel subscribes to the shared
' IsBusyChanged event when built and unsubscribes in OnClose, so every busy change refreshes all
' rows. Rows can be opened in their own panel by double-click, and the history can be archived and
' emptied. The shared Show and ShowGlobalExecutionHistoryCommand are the only ways to open it,
' because the constructor is private.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports ValmeZo.Language.Literals

Namespace Paneles
    Partial Public Class PanelExecutionHistory
        Inherits PanelBase

        ''' <summary>
        ''' Row wrapper that stores no copies of its own: each property re-reads the wrapped
        ''' request, so a property-changed notification is enough to refresh the row.
        ''' </summary>
        Public Class ExecutionRequestViewModel
            Inherits NotifyPropertyChanged

            Friend ReadOnly RenreVoExecutionRequest As RenreVoExecutionRequest
            Public ReadOnly Property Status As ExecutionStatus
                Get
                    Return RenreVoExecutionRequest.Status
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return RenreVoExecutionRequest.Name
                End Get
            End Property
            Public ReadOnly Property Code As String
                Get
                    Return RenreVoExecutionRequest.RenreVo
                End Get
            End Property
            Public ReadOnly Property Duration As String
                Get
                    ' The duration is formatted as text here, with 3 passed to ToDurationString,
                    ' so the grid binds to a string and not to the raw value.
                    Return RenreVoExecutionRequest.Duration.ToDurationString(3)
                End Get
            End Property
            Public ReadOnly Property StartDate As DateTime?
                Get
                    Return RenreVoExecutionRequest.StartDate
                End Get
            End Property
            Public ReadOnly Property EndDate As DateTime?
                Get
                    Return RenreVoExecutionRequest.EndDate
                End Get
            End Property
            Public ReadOnly Property RecordsAffected As Integer?
                Get
                    Return RenreVoExecutionRequest.RecordsAffected
                End Get
            End Property

            Friend Sub New(req As RenreVoExecutionRequest)
                RenreVoExecutionRequest = req
            End Sub

            Friend Sub RaiseStatusMightHaveChanged()
                ' Passing Nothing as the property name is the usual INotifyPropertyChanged signal
                ' that every property may have changed, so one call refreshes Status, dates,
                ' duration and record count together.
                RaisePropertyChanged(Nothing)
            End Sub

        End Class

        Property History As ObservableCollection(Of ExecutionRequestViewModel)
        Private Sub New(list As IEnumerable(Of RenreVoExecutionRequest))
            MyBase.New(SqlHistory)
            InitializeComponent()
            ' Archived requests are filtered out before wrapping, so archived requests never
            ' appear as rows.
            History = New ObservableCollection(Of ExecutionRequestViewModel)(list.EmptyIfNull().Where(Function(req) Not req.IsArchived).Select(Function(req) New ExecutionRequestViewModel(req)))
            DataContext = New Clon(Me)
            StartSize = New Size(800, 500)
            AcceptIconVisible = False
            MostrarBtnCancelar = False
            ' The event is reached through the type name, so it is shared; OnClose must remove
            ' this handler, or the shared event keeps the closed panel alive and keeps calling it.
            AddHandler RenreVoExecutionRequest.IsBusyChanged, AddressOf Me.OnExecutionRequestIsBusyChanged
        End Sub

        Public Property DeleteHistoryCommand As New Comando(AddressOf DeleteHistory)
        ''' <summary>
        ''' The can-execute check admits only row view models, so a double-click on anything else
        ''' runs nothing.
        ''' </summary>
        Public Property DoubleClickCommand As New Comando(AddressOf OnItemDoubleClick, Function(item) TypeOf item Is ExecutionRequestViewModel)

        Private Sub OnItemDoubleClick(item As ExecutionRequestViewModel)
            PanelRenreVoExecutionRequest.Show(item.RenreVoExecutionRequest)
        End Sub

        Private Sub DeleteHistory()
            ' Every request is archived first and the collection is cleared only afterwards, since
            ' clearing an ObservableCollection inside its own For Each would throw.
            For Each req In History
                req.RenreVoExecutionRequest?.Archive()
            Next
            History.Clear()
        End Sub

        Private Sub OnExecutionRequestIsBusyChanged(isBusy As Boolean)
            ' The isBusy value is ignored; whichever request changed, all rows re-read their
            ' state.
            EmptyIfNull(History).ForEach(Sub(req) req.RaiseStatusMightHaveChanged())
        End Sub

        Public Overrides Sub OnClose()
            MyBase.OnClose()
            RemoveHandler RenreVoExecutionRequest.IsBusyChanged, AddressOf Me.OnExecutionRequestIsBusyChanged
        End Sub

        Public Shared Sub Show(list As IEnumerable(Of RenreVoExecutionRequest))
            VentanaBase.MostrarVentana(New PanelExecutionHistory(list))
        End Sub

        Public Shared Property ShowGlobalExecutionHistoryCommand As New Comando(AddressOf ShowGlobalExecutionHistory)

        Private Shared Sub ShowGlobalExecutionHistory()
            ' Opens the panel over every known request; archived ones are still dropped by the
            ' constructor.
            Show(RenreVoExecutionRequest.AllRequests)
        End Sub

    End Class

End Namespace
