' Derives the display values for the result area and the tab header. Row and column labels are
' summed over Tables, and the visible-row label comes from the editor. Status is computed on each
' read: a recorded CurrentError overrides the last action's own status, and no action means
' Waiting. Status text, icons, the latest important warning and elapsed time are built from it.
' OnStatusChanged reads these values to refresh the bound status properties.
Imports ValmeZo
Imports DorsaVel
Imports System.Windows.Media
Namespace Sydadex.Etl.View
Partial Public Class FileSQLViewModel

	''' <summary>
	''' For example, two tables with 3 and 4 rows give ParameterRows formatted with 7. One row uses
	''' the singular literal, and zero shows " - ".
	''' </summary>
	Public ReadOnly Property NumRegistros As String
		Get
			Dim count = GetRowCount()
			If count = 1 Then
				Return ValmeZo.Language.Literals.OneRow
			ElseIf count > 0 Then
				Return String.Format(ValmeZo.Language.Literals.ParameterRows, count)
			Else
				Return " - "
			End If
		End Get
	End Property

	''' <summary>
	''' Empty when every row is visible, including 0 of 0. For example, 3 visible of 7 gives
	''' ParameterVisibles with 3, and 1 visible uses ParameterVisible.
	''' </summary>
	Public ReadOnly Property NumRegistrosVisibles As String
		Get
			Dim count = FileEditorSQL.GetVisibleRowCount()
			If count = GetRowCount() Then
				Return String.Empty
			ElseIf count = 1 Then
				Return String.Format(ValmeZo.Language.Literals.ParameterVisible, count)
			Else
				Return String.Format(ValmeZo.Language.Literals.ParameterVisibles, count)
			End If
		End Get
	End Property

	Public ReadOnly Property NumColumnas As String
		Get
			Dim count = GetColumnCount()
			If count = 1 Then
				Return ValmeZo.Language.Literals.OneColumn
			ElseIf count > 0 Then
				Return String.Format(ValmeZo.Language.Literals.ParameterColumns, count)
			Else
				Return " - "
			End If
		End Get
	End Property

	Public Function GetRowCount() As Integer
		' Tables is never Nothing, so before any run both sums are 0.
		Return Tables.Sum(Function(dt) dt.Rows.Count)
	End Function

	Public Function GetColumnCount() As Integer
		Return Tables.Sum(Function(dt) dt.Columns.Count)
	End Function

	Public ReadOnly Property Status As ExecutionStatus
		Get
			If CurrentError IsNot Nothing Then
				Return ExecutionStatus.Error
			ElseIf LastAction IsNot Nothing Then
				Return LastAction.Status
			Else
				Return ExecutionStatus.Waiting
			End If
		End Get
	End Property

	Public ReadOnly Property Warning As LogMessage
		Get
			Dim act = LastAction
			If act Is Nothing Then Return Nothing
			' The last message flagged IsImportant wins, so a later warning replaces an earlier
			' one.
			Return act.AllLogMessages.LastOrDefault(Function(msg) msg.IsImportant)
		End Get
	End Property

	Private Function GetStatusText() As String
		Dim action = LastAction
		' LastEnvironmentName is captured when the run starts, so the text names the connection
		' that run used even after the connection changes.
		Dim envName = LastEnvironmentName
		Select Case Status
			Case ExecutionStatus.Executing
				Return String.Format("{0} ({1})", ValmeZo.Language.Literals.Executing, envName)
			Case ExecutionStatus.Cancelling
				Return ValmeZo.Language.Literals.Cancelling
			Case ExecutionStatus.Error
				Return String.Format("{0} ({1})", ValmeZo.Language.Literals.AnErrorOccurredDuringQueryExecution, envName)
			Case ExecutionStatus.Correct
				Dim warning = Me.Warning
				If warning IsNot Nothing Then
					Return String.Format("{0} ({1})", warning.Text, envName)
				ElseIf action.EndExecutionDate.HasValue Then
					Return String.Format("{0} {1} ({2})", ValmeZo.Language.Literals.QueryExecutedSuccessfullyAt, action.EndExecutionDate.Value.ToLongTimeString(), envName)
				Else
					Return String.Format("{0}", ValmeZo.Language.Literals.QueryExecutedSuccessfullyAt)
				End If
			Case Else
				Return String.Empty
		End Select
	End Function

	''' <summary>
	''' Waiting shows no icon, and Correct shows Check or Warning depending on Warning. Every other
	''' status uses its own Image16.
	''' </summary>
	Private Function GetStatusIcon() As ImageSource
		If Status = ExecutionStatus.Waiting Then
			Return Nothing
		ElseIf Status = ExecutionStatus.Correct Then
			If Warning Is Nothing Then
				Return ImagenesEtl.Check
			Else
				Return ImagenesEtl.Warning
			End If
		Else
			Return Status.Image16
		End If
	End Function

	Public Overrides ReadOnly Property HeaderIcon As ImageSource
		Get
			' The file's normal icon is shown while idle, or when the tab is selected and not
			' executing or cancelling. An unselected tab shows the status icon, so a background
			' run's outcome stays visible.
			If Status = ExecutionStatus.Waiting OrElse (_TabBase.IsSelected AndAlso Not {ExecutionStatus.Executing, ExecutionStatus.Cancelling}.Contains(Status)) Then
				Return MyBase.HeaderIcon
			Else
				Return GetStatusIcon()
			End If
		End Get
	End Property

	Public ReadOnly Property Duracion As String
		Get
			If LastAction Is Nothing Then Return "-"
			' Before any run this is "-". During a run, the timer raises this property every 50
			' ms.
			Return LastAction.Duration.ToDurationString()
		End Get
	End Property


End Class
End Namespace
