' Runs the selected code as an ExecuteSydadexEtlCodeAction on a worker thread and applies its
' results to the view model. Both public entry points share one private ExecuteAsync. They differ
' only in a code setter, which fills an ExecutionData before the run, and a completion callback,
' which receives it afterwards. Each action is appended to ExecutedActions, and results are
' applied only if that action is still LastAction. While the action runs, its message and status
' events update SQL, RenreVo and the status display, and they are unsubscribed in Finally.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Namespace Sydadex.Etl.View
Partial Public Class FileSQLViewModel

	''' <summary>
	''' Holds the state of one run from the code setter to the completion callback. EngineContext is
	''' fixed at construction, and the other properties are filled in as the run proceeds.
	''' </summary>
	Private Class ExecutionData

		Public Sub New(ByVal engine As EngineContext)
			_EngineContext = engine
		End Sub

		Public Sub FillCode(ByVal codeSetter As Action(Of ExecutionData))
			codeSetter.Invoke(Me)
		End Sub

		''' <summary>
		''' CodeToExecute differs from OriginalCode only in statistics runs, where it holds
		''' generated SQL. OriginalCode is the text the statistics tab receives.
		''' </summary>
		Public Property CodeToExecute As String
		Public Property OriginalCode As String
		Public Property Action As ExecuteSydadexEtlCodeAction
		Public ReadOnly Property EngineContext As EngineContext
		Public Property ResultsDataTables As IEnumerable(Of DataTable)
	
	End Class

	''' <summary>
	''' Normal run: on completion, one statistics tab is added for each result table.
	''' </summary>
	Public Async Function ExecuteAsync() As Task
		Await ExecuteAsync(AddressOf GetSelectedCode, AddressOf AddStatisticsResultTabs)
	End Function

	''' <summary>
	''' Statistics run: the selection is rewritten into a statistics query, and the first returned
	''' table is shown as statistics.
	''' </summary>
	Public Async Function ShowStatisticsAsync() As Task
		Await ExecuteAsync(AddressOf GetCodeForStatistics, AddressOf OnCompleteStatisticsQuery)
	End Function

	Private Sub GetSelectedCode(ByVal data As ExecutionData)
		data.CodeToExecute = GetSelectedCode()
		data.OriginalCode = data.CodeToExecute
	End Sub

	Private Function GetSelectedCode() As String
		Return FileEditorSQL.GetSelectedCode()
	End Function

	Private Sub GetCodeForStatistics(ByVal data As ExecutionData)
		data.OriginalCode = GetSelectedCode()
		data.CodeToExecute = data.OriginalCode.ToQueryStatement().SelectStatisticsSql()
	End Sub

	Private Sub OnCompleteStatisticsQuery(ByVal data As ExecutionData)
		' Action is Nothing when the code setter throws before the action is created and no
		' earlier run exists, because LastAction and Action are then both Nothing.
		If data.Action IsNot Nothing Then
			Dim statistics = data.Action.Tables.FirstOrDefault()
			If statistics IsNot Nothing Then
				AddStatisticsTab(data.OriginalCode, Nothing, statistics, data.EngineContext)
				SelectedTab = Wpf.Controls.TabsResultItem.CreateFromData(statistics)
			End If
		End If
		' The plain Result tab is hidden after a statistics run.
		FileEditorSQL.TabsResultado.SetTabVisibility(Wpf.Controls.TabsResultItem.Result, False)
	End Sub

	Private Async Function ExecuteAsync(ByVal codeSetter As Action(Of ExecutionData), ByVal onComplete As Action(Of ExecutionData)) As Task
		' Clearing CurrentError first lets Status report the new action's state instead of an
		' earlier error. The timer then ticks Duracion until OnStatusChanged stops it.
		CurrentError = Nothing
		TimerEjecucion.Start()
		SQL = String.Empty
		RenreVo = String.Empty

		Dim engine As EngineContext = Project.CreateEngineContext()
		Dim data = New ExecutionData(engine)

		Try
			data.FillCode(codeSetter)

			Dim query = data.CodeToExecute
			data.Action = New ExecuteSydadexEtlCodeAction(query, Nombre, (FileInfo?.ToFileLocation).IfIsNull(Project.ArchivoProyecto.ToFileLocation))
			' The action is added before it executes, so LastAction, Status and the message
			' handlers all refer to it during the run.
			ExecutedActions.Add(data.Action)
			RunningAction = data.Action
			' LastAction is computed from ExecutedActions, so its change must be raised by hand.
			RaisePropertyChanged("LastAction")
			SubscribeActionEvents(data.Action)
			LastEnvironmentName = Project.CurrentConnectionName
			ShowTabs = True
			' A custom statistics tab from an earlier run is left for the Messages tab.
			If SelectedTab.IsCustom Then SelectedTab = Wpf.Controls.TabsResultItem.Messages
			' Task.Run moves execution off the calling thread, and Await resumes on the captured
			' context before Catch and Finally update bound properties.
			Await Task.Run(Sub() data.Action.Execute(engine))
		Catch ex As Exception
			' An error is recorded only for the most recent action, and CurrentError makes Status
			' return Error.
			If LastAction Is data.Action Then
				SelectedTab = Wpf.Controls.TabsResultItem.Messages
				CurrentError = ex
			End If
		Finally
			Dim action = data?.Action
			If action IsNot Nothing Then UnsubscribeActionEvents(action)
			' Results, the tab selection and the completion callback apply only while this action
			' is still the latest one started.
			If LastAction Is action Then
				data.ResultsDataTables = action?.Tables
				Tables = data.ResultsDataTables
				ShowTabs = True
				SQL = action?.SqlInfo
				RenreVo = action?.RenreVoInfo
				RunningAction = Nothing
				OnStatusChanged()
				RaisePropertyChanged("Duracion")
				RaisePropertyChanged("LastAction")
				SelectedTab = action.BestTabResult()
				FileEditorSQL.TabsResultado.SetTabVisibility(Wpf.Controls.TabsResultItem.Result, HasResult)
				' The callback runs last, after Tables is set, so HasResult and ResultsDataTables
				' reflect this run.
				CoreModule.Try(Sub() onComplete.Invoke(data))
			End If
		End Try
	End Function


	Private Sub SubscribeActionEvents(ByVal act As EngineAction)
		act.AddOnNewMessageHandler(AddressOf OnCurrentActionNewMessage)
		AddHandler act.StatusChanged, AddressOf OnCurrentActionStatusChanged
	End Sub

	Private Sub UnsubscribeActionEvents(ByVal act As EngineAction)
		act.RemoveOnNewMessageHandler(AddressOf OnCurrentActionNewMessage)
		RemoveHandler act.StatusChanged, AddressOf OnCurrentActionStatusChanged
	End Sub

	Private LastMessageUpdate As DateTime = Date.Now

	Private Sub OnCurrentActionNewMessage(ByVal logMessage As LogMessage)
		' Refreshes the live SQL and RenreVo only when an SQL execution starts and the elapsed
		' value since the last refresh exceeds 1. This throttles updates when statements start in
		' quick succession.
		If TypeOf logMessage Is StartsSqlExecutionLogMessage AndAlso LastMessageUpdate.SecondsElapsed(2) > 1 Then
			Me.SQL = LastAction?.SqlInfo
			Me.RenreVo = LastAction?.RenreVoInfo
			LastMessageUpdate = Date.Now
		End If
	End Sub

	Private Sub OnCurrentActionStatusChanged(ByVal action As EngineAction, ByVal status As ExecutionStatus)
		OnStatusChanged()
		' The command refresh is posted to the tab's dispatcher because status events may come
		' from the worker thread.
		_TabBase.Dispatcher.BeginInvoke(Sub() ShowExecutingQueryCommand.RaiseCanExecuteChanged())
	End Sub

	Public Property EjecutarCommand As Comando

	Public Property VerSqlComando As Comando

	Public Property VerHistorialEjecucionCommand As Comando

	Public Property ShowExecutingQueryCommand As Comando

	''' <summary>
	''' Grows by one entry per run. Its last entry is LastAction, and AllRenreVoRequests reads all
	''' of them.
	''' </summary>
	Private ReadOnly ExecutedActions As New List(Of EngineAction)


End Class
End Namespace
