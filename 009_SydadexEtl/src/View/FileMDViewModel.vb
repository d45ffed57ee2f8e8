' View model for a markdown editor tab. It runs the selected text as an ETL engine action, renders
' the markdown to an HTML file and opens it, and offers insert commands for the editor. Execute
' starts ExecuteAsync, which creates an action, listens to its status, runs it on a worker thread
' and, when it finishes, records it as LastAction and shows the results. CurrentExecutingAction is
' the shared state: Nothing means idle, and a running action means the next Execute cancels it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Alternet.Editor.Wpf
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls

Namespace Sydadex.Etl.View

    Public Class FileMDViewModel
        Inherits FileViewModel
        Implements IDisplayPanelEditor

        ''' <summary>
        ''' Backs the flag that shows the result panel; ExecuteAsync sets it to True after every
        ''' run.
        ''' </summary>
        Private _ShowExecutionResult As Boolean
        Public Property ShowExecutionResult As Boolean

            Get
                Return _ShowExecutionResult
            End Get

            Set(value As Boolean)
                _ShowExecutionResult = value
                RaisePropertyChanged(NameOf(ShowExecutionResult))
            End Set

        End Property

        ''' <summary>
        ''' ExecuteAsync sets this after each run, so bound tab controls follow the outcome.
        ''' </summary>
        Private _SelectedExecutionResultTab As TabsResultItem
        Public Property SelectedExecutionResultTab As TabsResultItem
            Get
                Return _SelectedExecutionResultTab
            End Get

            Set(value As TabsResultItem)
                _SelectedExecutionResultTab = value
                RaisePropertyChanged(NameOf(SelectedExecutionResultTab))
            End Set
        End Property

        ''' <summary>
        ''' Keeps the finished action after CurrentExecutingAction is cleared, so its results stay
        ''' reachable.
        ''' </summary>
        Private _LastAction As EngineAction
        Public Property LastAction As EngineAction
            Get
                Return _LastAction
            End Get
            Private Set(value As EngineAction)
                _LastAction = value
                RaisePropertyChanged(NameOf(LastAction))
            End Set

        End Property

        ''' <summary>
        ''' The null-conditional yields Nothing while no action is running.
        ''' </summary>
        Public ReadOnly Property CurrentActionStatus As ExecutionStatus
            Get
                Return CurrentExecutingAction?.Status
            End Get
        End Property

        Public Sub New(view As FileEditorMD, read As ReadFileOutput, app As App)
            MyBase.New(view, read, app)

            ' Field initializers run right after MyBase.New, so these command objects already
            ' exist here.
            CustomCommands = New Comando() {ShowHtmlCommand, InsertTableCommand, InsertChartCommand, InsertSectionCommand}
        End Sub

        ''' <summary>
        ''' Hides the base member and returns the base tab object converted to FileEditorMD.
        ''' </summary>
        Public Shadows ReadOnly Property FileEditorMD As FileEditorMD
            Get
                Return _TabBase
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes the caret through the editor, which must be a TextEditor for the cast
        ''' to succeed.
        ''' </summary>
        Public Overloads Property CurrentTextPosition As System.Drawing.Point Implements IDisplayPanelEditor.CurrentTextPosition
            Get
                Return CType(FileEditorMD.Editor, TextEditor).Position
            End Get
            Set(value As System.Drawing.Point)
                CType(FileEditorMD.Editor, TextEditor).Position = value
            End Set
        End Property

        Private ReadOnly Property IDisplayPanelEditor_Text As String Implements IDisplayPanelEditor.Text
            Get
                Return Texto
            End Get
        End Property

        ''' <summary>
        ''' One command serves as start, cancel and clear, depending on the state Execute finds.
        ''' </summary>
        Public Property ExecuteCommand As Comando = New Comando(AddressOf Execute)

        ''' <summary>
        ''' CanExecute is false while HTML is being built, and ShowHtml raises CanExecuteChanged on
        ''' entry and in Finally, so the command is disabled for the whole run.
        ''' </summary>
        Private ReadOnly _ShowHtmlCommand As New Comando(Literals.ShowHtml, Async Sub() Await ShowHtml(), Function() Not IsGeneratingHtml)

        Public ReadOnly Property ShowHtmlCommand As Comando
            Get
                Return _ShowHtmlCommand
            End Get
        End Property

        Public Property InsertChartCommand As Comando = ExtensionesDeDisplayPanelEditor.CreateInsertSectionCommand(Me)
        Public Property InsertTableCommand As Comando = ExtensionesDeDisplayPanelEditor.CreateInsertTableCommand(Me)
        Public Property InsertSectionCommand As Comando = ExtensionesDeDisplayPanelEditor.CreateInsertSectionCommand(Me)

        Private Function CreateDisplayFileOptions() As CreateDisplayFileOptions Implements IDisplayPanelEditor.CreateDisplayFileOptions
            Return Project.CreateDisplayFileOptions()
        End Function

        ''' <summary>
        ''' Replaces the editor's current block with the markdown link for the new panel.
        ''' </summary>
        Public Sub OnNewDisplayPanelCreated(file As FileLocation, markdownLinkText As String) Implements IDisplayPanelEditor.OnNewDisplayPanelCreated
            FileEditorMD.Editor.ReplaceBlock(markdownLinkText, True)
        End Sub

        ''' <summary>
        ''' Idle starts a run without awaiting it. A running action is cancelled. A finished action
        ''' that is still held is cleared.
        ''' </summary>
        Private Sub Execute()
            If CurrentExecutingAction Is Nothing Then
                ExecuteAsync()
            ElseIf CurrentExecutingAction.Status = ExecutionStatus.Executing Then
                CurrentExecutingAction.Cancel()
            Else
                CurrentExecutingAction = Nothing
            End If
            ' Raised on every branch so bound status displays refresh at once.
            RaisePropertyChanged(NameOf(CurrentActionStatus))
        End Sub

        ''' <summary>
        ''' Subscribed only for the duration of ExecuteAsync.
        ''' </summary>
        Private Sub OnCurrentExecutingActionStatusChanged(action As EngineAction, status As ExecutionStatus)
            OnStatusChanged()
        End Sub

        Private Sub OnStatusChanged()
            RaisePropertyChanged(NameOf(CurrentActionStatus))
        End Sub

        ''' <summary>
        ''' Copies Modificado into the editor source's Modified flag, writing only when the two
        ''' differ.
        ''' </summary>
        Protected Overrides Sub OnModified()
            MyBase.OnModified()

            If Not FileEditorMD.Editor Is Nothing Then
                If CType(CType(FileEditorMD.Editor, TextEditor).Source, IEdit).Modified <> Modificado Then
                    CType(CType(FileEditorMD.Editor, TextEditor).Source, IEdit).Modified = Modificado
                End If
            End If
        End Sub

        Private IsGeneratingHtml As Boolean

        ''' <summary>
        ''' The output path is a subfolder of the temp directory named after the project folder,
        ''' holding Nombre with an .html extension. For example, notes.md becomes notes.html there.
        ''' </summary>
        Public Async Function ShowHtml() As Task
            Try
                IsGeneratingHtml = True
                ShowHtmlCommand.RaiseCanExecuteChanged()
                Mouse.OverrideCursor = Cursors.AppStarting
                Dim OutFile = TempDirectory.CombineExistingDirectory(Project.Carpeta.Name).Combine(Nombre).ChangeExtension(FileExtensions.html)

                ' YAML header removal, markdown building and the file write run on a worker
                ' thread. Only then is the finished file opened.
                Await Task.Run(
                    Sub()
                        Dim ee = Project.CreateEngineContext
                        Dim dir = Project.Carpeta.ToDirectoryLocation
                        Dim fl = FileInfo.ToFileLocation
                        Dim a = Texto.RemoveYamlHeader.BuildMarkdown(fl, dir, ee)
                        OutFile.WriteText(a.NiceMarkdownTransform)

                    End Sub)

                OutFile.Start
            Catch ex As Exception
                ' Clears the busy cursor before the error box appears. Finally clears it again on
                ' every path.
                Mouse.OverrideCursor = Nothing
                UserInteraction.Box(ex)
            Finally
                Mouse.OverrideCursor = Nothing
                IsGeneratingHtml = False
                ShowHtmlCommand.RaiseCanExecuteChanged()
            End Try

        End Function

        Public Async Function ExecuteAsync() As Task
            Try
                ' Only the selected text is sent to the engine.
                Dim Selected = CType(FileEditorMD.Editor, TextEditor).Selection.SelectedText
                CurrentExecutingAction = New ExecuteSydadexEtlCodeAction(Selected, Nombre, FileInfo?.ToFileLocation)
                ' Status changes during the run are forwarded as CurrentActionStatus
                ' notifications.
                AddHandler CurrentExecutingAction.StatusChanged, AddressOf OnCurrentExecutingActionStatusChanged

                ' The engine context is created on the calling thread before the worker starts.
                Dim Context = Project.CreateEngineContext()
                Await Task.Run(Sub() CurrentExecutingAction.Execute(Context))
            Catch ex As Exception
                SelectedExecutionResultTab = TabsResultItem.Messages
            Finally
                If CurrentExecutingAction IsNot Nothing Then
                    RemoveHandler CurrentExecutingAction.StatusChanged, AddressOf OnCurrentExecutingActionStatusChanged
                End If

                If CurrentExecutingAction.Tables.Count > 0 Then
                    SelectedExecutionResultTab = TabsResultItem.Result
                Else
                    SelectedExecutionResultTab = TabsResultItem.Messages
                End If

                ' The action's own BestTabResult is the value that remains selected.
                SelectedExecutionResultTab = CurrentExecutingAction.BestTabResult
                LastAction = CurrentExecutingAction

                ' Clearing the action returns Execute to its idle branch for the next press.
                Me.CurrentExecutingAction = Nothing
                ShowExecutionResult = True
                OnStatusChanged()

            End Try

        End Function

        Private CurrentExecutingAction As ExecuteSydadexEtlCodeAction

    End Class

End Namespace
