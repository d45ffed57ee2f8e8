Imports System.Windows
Imports System.Windows.Threading
Imports ValmeZo

Public Class WpfMessageBox

' esto nos permite llamar a MessageBox.Show desde cualquier hilo
' Está bastante guarro pero parece funcionar...
Implements IMessageBox

Private Const MessageTitle = "Crono"

    Private Sub Message(msg As Message) Implements IMessageBox.Message
        Dim dispatcher As Dispatcher = Application.Current?.Dispatcher
If dispatcher IsNot Nothing Then
            Dim action = Sub() ShowMessageBox(msg)
            ' BeginInvoke returns before the box is shown, so the caller does not wait; Invoke
            ' blocks until ShowMessageBox returns.
            If Application.Current.WindowsWithErrors.Count > 0 Then
                dispatcher.BeginInvoke(DispatcherPriority.Render, action) ' si se usa Normal, el mensaje sale detrás de la ventana que lo ha provocado, no se muestra
            Else
                dispatcher.Invoke(action)
End If
Else
ShowMessageBox(msg) ' Aquí llega en pruebas unitarias y en la consola no se muestra
End If
End Sub
Private Sub ShowMessageBox(msg As Message)
DorsaVelMessajeBox.Show(msg)
End Sub

    ''' <summary>
    ''' Asked on the calling thread, without the dispatcher. Yes or OK count as Yes, Cancel as
    ''' Cancel, and any other result as No.
    ''' </summary>
    Private Function Question(msg As Message) As QuestionResult Implements IMessageBox.Question
        Dim qr = DorsaVelMessajeBox.AskQuestion(msg)

        If qr = MessageBoxResult.Cancel Then
            Return QuestionResult.Cancel
        ElseIf qr = MessageBoxResult.Yes Or qr = MessageBoxResult.OK Then
            Return QuestionResult.Yes
        Else
            Return QuestionResult.No
        End If
    End Function
End Class
