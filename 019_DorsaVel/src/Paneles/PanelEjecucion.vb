Imports System.Collections.ObjectModel
Imports System.Windows.Controls

Namespace Paneles

    ''' <summary>
    ''' Runs an engine action in its own window: the log messages as they come, the status and the
    ''' duration, with a button to start it and one to cancel it.
    ''' </summary>
    Public Class PanelEjecucion
        Inherits PanelBase

        Public Sub New(action As EngineAction, context As EngineContext)
            MyBase.New(action?.ShortDescription)
            Me.Action = action
            Me.Context = context
            ' The window only closes: there is nothing to save.
            BtnAceptarSoloCierra = True
            CerrarSinPreguntar = True
            MostrarBtnCancelar = False
            StartSize = New Size(750, 450)
            ExecuteCommand = New Comando(Literals.Execute, Sub() Start(), Function() Not IsRunning AndAlso Me.Action.Status = ExecutionStatus.Waiting)
            CancelCommand = New Comando(Literals.Cancel, Sub() Me.Action.Cancel(), Function() IsRunning)

            Dim botones As New StackPanel With {.Orientation = Orientation.Horizontal}
            For Each c In {ExecuteCommand, CancelCommand}
                botones.Children.Add(New Button With {.Content = c.Name, .Command = c, .Margin = New Thickness(2), .MinWidth = 80})
            Next
            StatusText = New TextBlock With {.Margin = New Thickness(6, 2, 2, 2), .VerticalAlignment = VerticalAlignment.Center}
            botones.Children.Add(StatusText)
            DockPanel.SetDock(botones, Dock.Top)
            Dim lista As New ListBox With {.ItemsSource = Messages}
            Dim root As New DockPanel
            root.Children.Add(botones)
            root.Children.Add(lista)
            Items.Add(root)
            ShowStatus()
            AddHandler Loaded, Sub() If StartOnLoad AndAlso Me.Action.Status = ExecutionStatus.Waiting Then Start()
        End Sub

        ''' <summary>
        ''' The action starts as soon as the window is shown.
        ''' </summary>
        Public Property StartOnLoad As Boolean
        ''' <summary>
        ''' The window closes when the action ends.
        ''' </summary>
        Public Property CloseOnFinish As Boolean
        ''' <summary>
        ''' Called with the final status when the action ends.
        ''' </summary>
        Public Property OnComplete As System.Action(Of ExecutionStatus)

        Public ReadOnly Property Action As EngineAction
        Public ReadOnly Property Context As EngineContext
        Public ReadOnly Property Messages As New ObservableCollection(Of String)
        Public ReadOnly Property ExecuteCommand As Comando
        Public ReadOnly Property CancelCommand As Comando
        Public ReadOnly Property IsRunning As Boolean

        Private ReadOnly StatusText As TextBlock

        ''' <summary>
        ''' Runs the action on a worker thread; its messages reach the list through the dispatcher.
        ''' An error is already stored on the action (Exception, Status) and shown in the list.
        ''' </summary>
        Public Async Sub Start()
            _IsRunning = True
            RaiseCommands()
            ShowStatus()
            Action.AddOnNewMessageHandler(AddressOf OnNewMessage)
            Try
                Await Task.Run(Sub() Action.Execute(Context))
            Catch ex As Exception
                Messages.Add(ex.Message)
            Finally
                Action.RemoveOnNewMessageHandler(AddressOf OnNewMessage)
                _IsRunning = False
            End Try
            RaiseCommands()
            ShowStatus()
            OnComplete?.Invoke(Action.Status)
            If CloseOnFinish AndAlso Action.Status = ExecutionStatus.Correct Then Close()
        End Sub

        Private Sub OnNewMessage(message As LogMessage)
            Dispatcher.BeginInvoke(Sub() Messages.Add(message.Text))
        End Sub

        Private Sub RaiseCommands()
            ExecuteCommand.RaiseCanExecuteChanged()
            CancelCommand.RaiseCanExecuteChanged()
        End Sub

        Private Sub ShowStatus()
            StatusText.Text = If(Action Is Nothing, Nothing, $"{Action.Status} {If(Action.EndExecutionDate.HasValue, Action.Duration.ToString("hh\:mm\:ss"), "")}")
        End Sub

        ''' <summary>
        ''' Runs the action in a modal window that starts at once; the status it ended with.
        ''' </summary>
        Public Shared Function ShowDialog(action As EngineAction, context As EngineContext, closeOnFinish As Boolean) As ExecutionStatus
            Dim p As New PanelEjecucion(action, context) With {.StartOnLoad = True, .CloseOnFinish = closeOnFinish}
            VentanaBase.MostrarVentana(p)
            Return action.Status
        End Function

        ''' <summary>
        ''' Runs a plain SQL statement on the context's connection in a modal window.
        ''' </summary>
        Public Shared Function ShowDialog(sql As String, context As EngineContext) As ExecutionStatus
            Return ShowDialog(New ExecuteNonQueryAction(sql.FreeSqlToRenreVo, sql), context, True)
        End Function

        ''' <summary>
        ''' Runs the action in a window that doesn't block the others; onComplete gets the final status.
        ''' </summary>
        Public Shared Sub Show(action As EngineAction, context As EngineContext, onComplete As System.Action(Of ExecutionStatus))
            VentanaBase.MostrarVentanaNoModal(New PanelEjecucion(action, context) With {.StartOnLoad = True, .OnComplete = onComplete})
        End Sub

    End Class

End Namespace
