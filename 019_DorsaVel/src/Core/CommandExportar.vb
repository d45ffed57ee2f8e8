Imports System.Windows.Input

Partial Public Class Comando

    ''' <summary>
    ''' The routed command "Exportar" that a panel binds (CommandBindingExt) to its export commands.
    ''' </summary>
    Public Shared ReadOnly Property CommandExportar As New RoutedUICommand("Exportar", "Exportar", GetType(Comando))

End Class
