' Shows the results of a report's RenreVo code in a dialog with several views: a tabular result, a
' chart, a Gantt chart, the transpiled SQL and the editable code itself. The start view follows
' the report's visualization mode. Selecting a data view runs the query asynchronously when no
' table and no error are cached. Leaving the RenreVo view after an edit validates the code:
' invalid code keeps the user there, and valid code drops the cached table so the next data view
' re-runs the query. Each run is tracked through CurrentExecutingAction so that only the latest
' run publishes its results.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
''' <summary>
''' Lógica de interacción para PanelReport.xaml
''' </summary>
Partial Class PanelReport
    Inherits PanelBase

    Public Property SelectedView As PanelReportView

        Get
            Return _SelectedView
        End Get

        Set(value As PanelReportView)
            ' Only an edited RenreVo is checked, and only when the user leaves the RenreVo view.
            If _SelectedView = PanelReportView.RenreVo AndAlso RenreVoHasChanged Then

                If IsRenreVoCorrect() Then
                    Me.RenreVoHasChanged = False
                    ' Clearing the table lets the check below re-run the query against the edited
                    ' code.
                    Me.DataTable = Nothing
                Else
                    ' Invalid code resets the requested view to the current one, so the selection
                    ' stays on RenreVo.
                    value = _SelectedView
                End If

            End If

            _SelectedView = value

            ' A stored exception also blocks the automatic run, so after a failure only
            ' ExecuteQueryCommand runs the query again.
            If value.IsIn(PanelReportView.Table, PanelReportView.Graph, PanelReportView.Gantt) AndAlso DataTable Is Nothing AndAlso Me.DataTableException Is Nothing Then ExecuteQuery()

        End Set

    End Property

    Private RenreVoHasChanged As Boolean
    Private _SelectedView As PanelReportView

    Public Property RenreVo As String
        Get
            Return _RenreVo
        End Get
        Set(value As String)
            _RenreVo = value
            ' Setting the code marks it for validation on the next view switch.
            Me.RenreVoHasChanged = True
        End Set
    End Property
    Private _RenreVo As String

    Public ReadOnly Property SQL As String
        Get

            ' The SQL is transpiled lazily, only while the Sql view is selected and no text is
            ' cached. A failure caches the stack trace as an SQL comment, so the transpile is not
            ' retried.
            If SelectedView = PanelReportView.Sql AndAlso _Sql.IsNullOrEmpty Then
                Try
                    Dim enumerableSql = RenreVo.ToStatements.Transpile(ExecutionOptions.CreateExecutionHandler.CreateEngineContext)
                    _Sql = enumerableSql.JoinSpacedLines
                Catch ex As Exception
                    _Sql = ex.FullStackTrace.CommentSql
                End Try

            End If
            Return _Sql
        End Get
    End Property

    Public ReadOnly Property ShowChartError As Boolean
        Get
            Return IsExecutingQuery = False AndAlso DataTableException Is Nothing
        End Get
    End Property

    Public ReadOnly Property VisualizationMode As EtlReportVisualizationMode
        Get
            Return Me.EtlReport.VisualizationMode
        End Get
    End Property

    Public ReadOnly Property AllowReexecuteQuery As Boolean
        Get
            ' These are the same three views that trigger the automatic run in SelectedView.
            Return SelectedView.IsIn(PanelReportView.Table, PanelReportView.Graph, PanelReportView.Gantt)
        End Get
    End Property

    Public Property DataTableException As Exception

    Public Property DataTable As DataTable

    Public Property IsExecutingQuery As Boolean

    Private _Sql As String

    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property EtlReport As EtlReport

    Public ReadOnly Property ExecutionOptions As ProjectExecutionOptions

    ''' <summary>
    ''' The fields are set directly rather than through the RenreVo setter, so RenreVoHasChanged
    ''' starts False and the first view switch does not validate.
    ''' </summary>
    Private Sub New(report As EtlReport, executionOptions As ProjectExecutionOptions, startView As PanelReportView)
        MyBase.New(report.Name)
        Me.InitializeComponent()
        Me._StartView = startView
        Me._RenreVo = report.RenreVo

        Me._EtlReport = report
        Me._Project = executionOptions.Project
        Me._ExecutionOptions = executionOptions

        MyBase.MostrarBtnAceptar = False
        MyBase.MostrarBtnCancelar = False
        MyBase.StartSize = New Size(900, 560)
        Me.DataContext = New Wpf.Clon(Me)
    End Sub

    Private _StartView As PanelReportView

    Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs)
        ' Assigning the property rather than the field starts the first query when the start view
        ' is Table or Gantt.
        Me.SelectedView = Me._StartView
        Me.NotifySomePropertiesMightHaveChanged()
    End Sub

    ReadOnly Property ShowExceptionCommand() As Wpf.Comando = New Wpf.Comando(
      Sub(ex As Exception) PanelTexto.Show(
         ex.FullStackTrace,
         True))

    Property ExecuteQueryCommand As New Wpf.Comando(
      Sub() ExecuteQuery())

    Private Function IsRenreVoCorrect() As Boolean

        Dim validationOptions = New RenreVoValidationOptions() With {.SentenceType = RenreVoValidationType.Sentence,
                .EngineContext = Me.ExecutionOptions.CreateExecutionHandler.CreateEngineContext}
        Dim validations = Me.RenreVo.CheckIsValidRenreVo(validationOptions)
        If validations.IsValid = False Then
            ValmeZo.UserInteraction.Box(validations)
            Return False
        Else
            Return True
        End If

    End Function
    Public Shared Sub Show(report As EtlReport, executionOptions As ProjectExecutionOptions)
        ' Gantt mode opens on the Gantt view, and every other mode opens on Table.
        Dim startView As PanelReportView = If(report.VisualizationMode = EtlReportVisualizationMode.Gantt, PanelReportView.Gantt, PanelReportView.Table)
        Dim panel = New PanelReport(report, executionOptions, startView)
        panel.ShowDialog()
    End Sub

    Private Sub GridControl_AutoGeneratingColumn(sender As Object, e As DevExpress.Xpf.Grid.AutoGeneratingColumnEventArgs)
        Dim gridControl = DirectCast(sender, DevExpress.Xpf.Grid.GridControl)
        e.Column.DarFormato(gridControl)
    End Sub

    Private Async Sub ExecuteQuery()

        ' When CheckAndNotifyCanExecute is False, no state changes and nothing runs.
        If Me.ExecutionOptions.CreateExecutionHandler.CheckAndNotifyCanExecute = False Then Return

        IsExecutingQuery = True
        ' The backing field is cleared without raising notifications; bound views are refreshed
        ' only after the run.
        Me._DataTable = Nothing
        Me.DataTableException = Nothing
        Dim exception1 As Exception = Nothing

        Dim action = New ExecuteSydadexEtlCodeAction(Me.RenreVo, ValmeZo.Language.Literals.Report)
        ' Marks this action as current, so a later call to ExecuteQuery supersedes it.
        Me.CurrentExecutingAction = action

        Try
            Await DirectCast(Me.DataContext, Wpf.Clon).RunTask(Sub() Me.ExecutionOptions.CreateExecutionHandler.CreateEngineContext.Execute(action))
        Catch ex As Exception
            ' The exception is captured instead of rethrown, so it can be published through
            ' DataTableException.
            exception1 = ex
        End Try
        ' A superseded run changes nothing. For example, if a second run starts before the first
        ' ends, the first finds the second action here and drops its own error and table.
        ' IsExecutingQuery stays True until the latest run finishes.
        If CurrentExecutingAction Is action Then
            CurrentExecutingAction = Nothing
            Me.DataTableException = exception1
            ' Only the first result table is shown; when Tables is Nothing, DataTable stays
            ' Nothing.
            Me._DataTable = action.Tables?.FirstOrDefault
            Me.IsExecutingQuery = False
            Me.NotifySomePropertiesMightHaveChanged()
        End If

    End Sub

    Private CurrentExecutingAction As ExecuteSydadexEtlCodeAction
End Class
End Namespace
