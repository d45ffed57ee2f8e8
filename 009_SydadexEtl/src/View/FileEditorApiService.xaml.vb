' Edits and runs an API service definition stored as the text of a file. The view model
' deserializes the file text into an ApiService when it is built. Edit, backup and save events
' write the object back into the text. F5 or ExecuteCommand goes through Execute, which starts
' ExecuteAsync, cancels the running action or clears a finished one. Status changes reach the
' bound Execute caption through CurrentActionStatus. The FileEditorApiService view builds this
' view model with itself as the view and uses it as DataContext.
Imports DorsaVel.Controls
Imports Sydadex.Sql
Imports ValmeZo
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Windows.Input

Imports DorsaVel


Namespace Sydadex.Etl.View

    ''' <summary>
    ''' Texto from the base class is the serialized form of ApiService. The constructor and
    ''' RecargarFichero read it into the object, and the edit, backup and save paths write it back
    ''' with SydadexSerialize.
    ''' </summary>
    Public Class FileApiServiceViewModel
        Inherits FileViewModel


        ''' <summary>
        ''' SQL and RenreVo hold the text shown in the result panes. Both are cleared when execution
        ''' starts and refilled from the finished action or by UpdateSQL.
        ''' </summary>
        Private _SQL As String = String.Empty
        Private _RenreVo As String = String.Empty

        Private _ShowExecutionResult As Boolean
        Private _SelectedExecutionResultTab As TabsResultItem
        Private _LastAction As EngineAction

        Public Property SQL As String
            Get
                Return _SQL
            End Get
            Set(value As String)
                _SQL = value
                RaisePropertyChanged(NameOf(SQL))
            End Set
        End Property

        Public Property RenreVo As String
            Get
                Return _RenreVo
            End Get
            Set(value As String)
                _RenreVo = value
                RaisePropertyChanged(NameOf(RenreVo))
            End Set
        End Property

        Public Property ShowExecutionResult As Boolean
            Get
                Return _ShowExecutionResult
            End Get
            Set(value As Boolean)
                _ShowExecutionResult = value
                RaisePropertyChanged(NameOf(ShowExecutionResult))
            End Set
        End Property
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
        ''' Only ExecuteAsync sets this, after the run ends. It keeps the finished action available
        ''' after CurrentExecutingAction has been reset to Nothing.
        ''' </summary>
        Public Property LastAction As EngineAction
            Get
                Return _LastAction
            End Get
            Private Set(value As EngineAction)
                _LastAction = value
                RaisePropertyChanged(NameOf(LastAction))
            End Set
        End Property
        Public ReadOnly Property CurrentActionStatus As ExecutionStatus
            Get

                ' When no action is running, the status reads as Waiting. The Execute button's
                ' caption is bound to this status.
                Return If(CurrentExecutingAction Is Nothing, ExecutionStatus.Waiting, CurrentExecutingAction.Status)
            End Get
        End Property


        ''' <summary>
        ''' Read through the view on every access rather than cached in this class.
        ''' </summary>
        Public ReadOnly Property Editor As ApiServiceEditor
            Get
                Return FileEditorApiService.ApiServiceEditor
            End Get
        End Property

        Private _ApiService As ApiService
        Public ReadOnly Property ApiService As ApiService
            Get
                Return _ApiService
            End Get
        End Property


        ''' <summary>
        ''' Returns the base class's _TabBase field as the concrete view type.
        ''' </summary>
        Public ReadOnly Property FileEditorApiService As FileEditorApiService
            Get
                Return _TabBase
            End Get
        End Property

        Public Sub New(view As FileEditorApiService, read As ReadFileOutput, app As App)
            MyBase.New(view, read, app)

            ' A new or whitespace-only file starts with a default ApiService instead of being
            ' deserialized.
            If Texto.TrimAllWhitespace.IsNullOrEmpty Then
                _ApiService = New ApiService
            Else
                _ApiService = Texto.SydadexDeserialize(Of ApiService)()
            End If
            CustomCommands = {}

            ' These handlers are detached in ClearResources.
            AddHandler view.ApiServiceEditor.ApiServiceEdited, AddressOf OnApiServiceEdited
            AddHandler view.PreviewKeyDown, AddressOf OnKeyDown
        End Sub

        Public Overrides Sub RecargarFichero()
            MyBase.RecargarFichero()
            ' Reparses the reloaded text and notifies bindings so the editor picks up the new
            ' ApiService instance.
            _ApiService = Texto.SydadexDeserialize(Of ApiService)
            RaisePropertyChanged(NameOf(ApiService))
        End Sub

        ''' <summary>
        ''' Transpiles the selection to show its SQL without running it.
        ''' </summary>
        Public Property ShowSqlCommand As Comando = New Comando(Sub() UpdateSQL())
        Public Property ExecuteCommand As Comando = New Comando(Sub() Execute()) ' Para que se actualice el estado cuando cambia la action



        ''' <summary>
        ''' Works as a three-way toggle. With no action it starts one, and while the action is
        ''' Executing it cancels it. With any other status it drops the action, so the next press
        ''' starts fresh. ExecuteAsync is not awaited, so this returns at its first Await.
        ''' </summary>
        Private Sub Execute()
            If CurrentExecutingAction Is Nothing Then
                ExecuteAsync()
            Else
                If CurrentExecutingAction.Status = ExecutionStatus.Executing Then
                    CurrentExecutingAction.Cancel()
                Else
                    CurrentExecutingAction = Nothing
                End If
            End If
            RaisePropertyChanged(NameOf(CurrentActionStatus))

        End Sub


        ''' <summary>
        ''' Parses the selected text into statements. Each statement's RenreVo text becomes one
        ''' block, and each statement's Transpile output is flattened into SQL blocks. For two
        ''' statements that transpile to 2 and 1 SQL strings, RenreVo gets 2 blocks and SQL gets 3.
        ''' Any exception clears both texts and shows the message on the Messages tab.
        ''' </summary>
        Friend Sub UpdateSQL()
            FileEditorApiService.TabsResultado.ClearMessages()
            Dim ec = Project.CreateEngineContext()
            Try
                Dim statements As List(Of IStatement) = Project.GetStatements(Editor.SelectedText, Nothing).ToList

                Dim renreVoTexts = statements.Select(Function(stm) stm.RenreVo)
                Dim sqlTexts = statements.SelectMany(Function(stm) stm.Transpile(ec)).ToList
                ' Two line breaks leave one blank line between blocks.
                Dim newLine = vbCrLf & vbCrLf
                RenreVo = String.Join(newLine, renreVoTexts)
                SQL = String.Join(newLine, sqlTexts)
                SelectedExecutionResultTab = TabsResultItem.SQL
            Catch ex As Exception
                SQL = String.Empty
                RenreVo = String.Empty
                FileEditorApiService.TabsResultado.WriteMessage(ex.Message, MessageStyle.Error_Message)
                SelectedExecutionResultTab = TabsResultItem.Messages
            End Try
            ' The result panel opens whether transpiling succeeded or failed.
            ShowExecutionResult = True
        End Sub


        ''' <summary>
        ''' PreviewKeyDown tunnels from the view before child controls see the key, so F5 reaches
        ''' Execute even while focus is inside the editor. Setting Handled stops the key going
        ''' further.
        ''' </summary>
        Private Sub OnKeyDown(sender As Object, e As KeyEventArgs)
            If e.Key = Key.F5 Then
                Execute()
                e.Handled = True
            End If
        End Sub
        ''' <summary>
        ''' Nothing means idle, which CurrentActionStatus reports as Waiting.
        ''' </summary>
        Private CurrentExecutingAction As ExecuteSydadexEtlCodeAction
        Private Sub OnCurrentExecutingActionStatusChanged(action As EngineAction, status As ExecutionStatus)
            OnStatusChanged()
        End Sub
        Private Sub OnStatusChanged()
            RaisePropertyChanged(NameOf(CurrentActionStatus))
        End Sub

        ''' <summary>
        ''' Each edit in the editor marks the file as modified and reserializes it, so Texto matches
        ''' the object model.
        ''' </summary>
        Private Sub OnApiServiceEdited(sender As Object, e As EventArgs)
            Modificado = True
            Texto = ApiService.SydadexSerialize()
        End Sub

        Protected Overrides Sub OnBeforeSaveBackup()
            MyBase.OnBeforeSaveBackup()
            ' Assigns the backing field _Texto rather than the Texto property used elsewhere.
            ' Validation and serialization run inside [Try].
            [Try](Sub()
                      Editor.ValidateCurrentViewModel()
                      _Texto = ApiService.SydadexSerialize()
                  End Sub)
        End Sub
        ''' <summary>
        ''' Saving goes ahead only when every validation passes, and the text is refreshed from
        ''' ApiService just before. Returning False stops the save.
        ''' </summary>
        Protected Overrides Function AllowSave() As Boolean
            If Editor.ValidateAllAndShowResult Then
                Texto = ApiService.SydadexSerialize()
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Detaches the handlers added in the constructor and disposes the editor after the base
        ''' cleanup.
        ''' </summary>
        Public Overrides Sub ClearResources()
            MyBase.ClearResources()

            RemoveHandler Editor.ApiServiceEdited, AddressOf OnApiServiceEdited
            RemoveHandler Editor.PreviewKeyDown, AddressOf OnKeyDown

            Editor.Dispose()
        End Sub
        ''' <summary>
        ''' Builds an action from the selected text and runs it on the thread pool, listening to its
        ''' status while it runs. Afterwards it picks the result tab and publishes LastAction, SQL
        ''' and RenreVo from the action. It then resets to idle so the Execute caption returns to
        ''' Waiting.
        ''' </summary>
        Public Async Function ExecuteAsync() As Task
            SQL = String.Empty
            RenreVo = String.Empty
            Try
                Dim code = Editor.SelectedText
                ' The location is Nothing when the file has no FileInfo.
                CurrentExecutingAction = New ExecuteSydadexEtlCodeAction(code, Nombre, FileInfo?.ToFileLocation)
                AddHandler CurrentExecutingAction.StatusChanged, AddressOf OnCurrentExecutingActionStatusChanged
                ' The engine context is created on the calling thread before the work moves to
                ' Task.Run.
                Dim ec = Project.CreateEngineContext
                Await Task.Run(Sub() CurrentExecutingAction.Execute(ec))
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
                SelectedExecutionResultTab = CurrentExecutingAction.BestTabResult

                ' Captured before CurrentExecutingAction is cleared, so the results stay
                ' reachable.
                LastAction = CurrentExecutingAction
                SQL = CurrentExecutingAction?.SqlInfo
                RenreVo = CurrentExecutingAction?.RenreVoInfo
                ' Resetting to Nothing sends the next Execute call back to its start branch.
                CurrentExecutingAction = Nothing
                ShowExecutionResult = True
                OnStatusChanged()
            End Try
        End Function


    End Class

    Partial Public Class FileEditorApiService
        Implements IFileEditor

        Public ReadOnly Property File As IO.FileInfo Implements IFileEditor.File
            Get
                Return ViewModel.FileInfo
            End Get
        End Property
        Private ReadOnly Property ViewModel As FileApiServiceViewModel
            Get
                ' The constructor always sets DataContext to a FileApiServiceViewModel, which this
                ' property relies on.
                Return DataContext
            End Get
        End Property


        ''' <summary>
        ''' InitializeComponent must run first because the view model constructor reads
        ''' view.ApiServiceEditor to attach its handler.
        ''' </summary>
        Public Sub New(read As ReadFileOutput, app As App)
            InitializeComponent()
            DataContext = New FileApiServiceViewModel(Me, read, app)
            BotonesAcciones = New RibbonAccionesEjectuarApiService(Me)
        End Sub

        ''' <summary>
        ''' Reads the view model flag that OnApiServiceEdited sets.
        ''' </summary>
        Public Overrides Function EstaModificado() As Boolean
            Return ViewModel.Modificado
        End Function

    End Class

End Namespace
