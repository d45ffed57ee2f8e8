Imports System.Windows.Input

''' <summary>
''' A command binding written in XAML: the commands of Value run when Command is executed (with its parameter), and
''' Command can execute when one of them can. With no Value the command stays disabled under the element.
''' </summary>
Public Class CommandBindingExt
    Inherits CommandBinding

    Public ReadOnly Property Value As New List(Of Object)

    Public Sub New()
        AddHandler Executed, AddressOf OnExecuted
        AddHandler CanExecute, AddressOf OnCanExecute
    End Sub

    Private Sub OnExecuted(sender As Object, e As ExecutedRoutedEventArgs)
        For Each c In Value.OfType(Of ICommand)
            If c.CanExecute(e.Parameter) Then c.Execute(e.Parameter)
        Next
        e.Handled = True
    End Sub

    Private Sub OnCanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Value.OfType(Of ICommand).Any(Function(c) c.CanExecute(e.Parameter))
        e.Handled = True
    End Sub

End Class
