Imports System.Collections.ObjectModel

Namespace Paneles

    ''' <summary>
    ''' The log of an action that is running elsewhere, in a window of its own: the messages it has logged, then each new
    ''' one as it comes, until the action ends or the window closes.
    ''' </summary>
    Public Class PanelActionLog
        Inherits PanelBase

        Private ReadOnly Action As EngineAction
        Private ReadOnly Messages As New ObservableCollection(Of String)

        Private Sub New(action As EngineAction)
            MyBase.New(action?.ShortDescription)
            Me.Action = action
            For Each m In action.AllLogMessages
                Messages.Add(m.Text)
            Next
            Items.Add(New ListBox With {.ItemsSource = Messages})
            StartSize = New Size(750, 450)
            BtnAceptarSoloCierra = True
            CerrarSinPreguntar = True
            MostrarBtnCancelar = False
            AcceptIconVisible = False
            action.AddOnNewMessageHandler(AddressOf OnNewMessage)
            AddHandler action.StatusChanged, AddressOf OnStatusChanged
        End Sub

        Private Sub OnNewMessage(message As LogMessage)
            Dispatcher.BeginInvoke(Sub() Messages.Add(message.Text))
        End Sub

        Private Sub OnStatusChanged(a As EngineAction, status As ExecutionStatus)
            If a.IsFinished Then Dejar()
        End Sub

        Public Overrides Sub OnClose()
            Dejar()
            MyBase.OnClose()
        End Sub

        Private Sub Dejar()
            Action.RemoveOnNewMessageHandler(AddressOf OnNewMessage)
            RemoveHandler Action.StatusChanged, AddressOf OnStatusChanged
        End Sub

        Public Shared Sub Show(action As EngineAction)
            VentanaBase.MostrarVentanaNoModal(New PanelActionLog(action))
        End Sub

    End Class

End Namespace
