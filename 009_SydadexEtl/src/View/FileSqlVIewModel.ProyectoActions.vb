' Previews the selected code without running it, keeps the editor's modified flag in step with the
' view model, and blocks a save-all close while a run is executing. It also detaches the event
' handlers on teardown and collects the RenreVo requests of every executed action.
Imports Sydadex.Sql
Imports ValmeZo
Imports DorsaVel
Imports System.Windows.Threading
Namespace Sydadex.Etl.View
Partial Public Class FileSQLViewModel
	Inherits FileViewModel


	''' <summary>
	''' Each parsed statement gives one RenreVo entry but can transpile to several SQL strings,
	''' which SelectMany flattens. Both outputs are joined with three line breaks, and the SQL tab
	''' is selected.
	''' </summary>
	Friend Sub UpdateSQL()
		FileEditorSQL.TabsResultado.ClearMessages()

		Dim engine As EngineContext = Project.CreateEngineContext()
		Try
			' An unsaved file has no FileInfo, so the null-conditional call yields Nothing and the
			' project file's location is given to IfIsNull as the alternative.
			Dim location = (FileInfo?.ToFileLocation()).IfIsNull(Project.ArchivoProyecto.ToFileLocation)
			' ToList parses the selection once, so both projections below read the same
			' statements.
			Dim statements = Project.GetStatements(FileEditorSQL.GetSelectedCode(), location).ToList
			Dim list = statements.Select(Function(stm) stm.RenreVo)
			Dim etl = statements.SelectMany(Function(i) i.Transpile(engine)).ToList
			Dim sep = vbCrLf + vbCrLf + vbCrLf
			RenreVo = String.Join(sep, list)
			SQL = String.Join(sep, etl)
			SelectedTab = Wpf.Controls.TabsResultItem.SQL
		Catch ex As Exception
			' Both outputs are cleared on failure, so text from an earlier preview is not left
			' beside the error message.
			SQL = String.Empty
			RenreVo = String.Empty
			FileEditorSQL.TabsResultado.WriteMessage(ex.Message, MessageStyle.Error)
			SelectedTab = Wpf.Controls.TabsResultItem.Messages
		End Try
		ShowTabs = True

	End Sub

	Protected Overrides Sub OnModified()
		MyBase.OnModified()
		' The flag is copied only when the editor exists and its value differs.
		If FileEditorSQL.Editor IsNot Nothing AndAlso FileEditorSQL.Editor.Source.Modified <> Modificado Then
			FileEditorSQL.Editor.Source.Modified = Modificado
		End If
	End Sub

	Protected Overrides Sub OnTabPreviewClosing(ByVal sender As TabBase, ByVal e As TabClosingEventArgs)
		MyBase.OnTabPreviewClosing(sender, e)
		' An earlier cancel from the base class is kept, and a save-all close is also cancelled
		' while Status is Executing.
		e.Cancel = e.Cancel OrElse ((e.CloseMode = TabCloseMode.AllSaved) AndAlso Status = ExecutionStatus.Executing)
	End Sub


	Public Overrides Sub ClearResources()
		' These detach the handlers the constructor attaches, so the timer, project and editor
		' stop calling into this view model.
		MyBase.ClearResources()
		RemoveHandler TimerEjecucion.Tick, AddressOf ActualizarTiempoEjecucion
		RemoveHandler Project.ConnectionChanged, AddressOf OnConnectionChanged
		RemoveHandler FileEditorSQL.PreviewKeyDown, AddressOf OnEditorKeyDown
		RemoveHandler FileEditorSQL.Editor.PreviewKeyDown, AddressOf OnEditorKeyDown
		RemoveHandler FileEditorSQL.IsSelectedChanged, AddressOf OnEditorIsSelectedChanged
		RemoveHandler FileEditorSQL.NumRegistrosVisiblesChanged, AddressOf OnEditorVisibleRowCountChanged
	End Sub

	Public Function AllRenreVoRequests() As IEnumerable(Of RenreVoExecutionRequest)
		' Each action's requests are flattened, nulls are dropped, and ToList returns a snapshot.
		Return ExecutedActions.Select(Function(a) New With {a, .items = a.AllRenreVoRequests}).
			Select(Function(i) i.items).SelectMany().SkipNulls().ToList()
	End Function

End Class
End Namespace
