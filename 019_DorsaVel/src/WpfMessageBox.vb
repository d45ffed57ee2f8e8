' Shows program messages and yes/no questions through DorsaVelMessajeBox, mapping WPF dialog
' results to QuestionResult.
Imports ValmeZo
Imports System.Windows
Imports System.Windows.Threading
Public Class WpfMessageBox : Implements IMessageBox

    Private Sub ShowMessageBox(msg As Message)
        DorsaVelMessajeBox.Show(msg)
    End Sub

    Private Sub IMessageBox_Message(msg As Message) Implements IMessageBox.Message
        Dim ms = msg
        Dim dispatcher = Application.Current?.Dispatcher
        If dispatcher IsNot Nothing Then
            Dim a As Action = Sub() ShowMessageBox(ms)
            ' With windows in error, the message is queued at Loaded priority without blocking the
            ' caller; otherwise Invoke shows it on the UI thread and waits.
            If Application.Current.WindowsWithErrors.Count > 0 Then
                dispatcher.BeginInvoke(a, DispatcherPriority.Loaded)
            Else
                dispatcher.Invoke(a)
            End If
        Else
            ' Without a WPF application, the box is shown on the calling thread.
            ShowMessageBox(ms)
        End If
    End Sub

    Private Function IMessageBox_Question(msg As Message) As QuestionResult Implements IMessageBox.Question

        Dim resultado = DorsaVelMessajeBox.AskQuestion(msg)
        ' Cancel is checked first; Yes or OK gives Si, any other result gives No.
        If resultado = MessageBoxResult.Cancel Then Return QuestionResult.Cancelar
        If resultado = MessageBoxResult.Yes Or resultado = MessageBoxResult.OK Then
            Return QuestionResult.Si
        Else
            Return QuestionResult.No
        End If
    End Function

End Class
