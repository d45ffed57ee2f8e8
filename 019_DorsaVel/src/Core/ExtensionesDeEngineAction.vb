Imports System.Runtime.CompilerServices

Public Module ExtensionesDeEngineAction

    ''' <summary>
    ''' Follows the log of a running action in its own window (<see cref="Paneles.PanelActionLog"/>).
    ''' </summary>
    <Extension>
    Public Sub ShowLog(action As EngineAction)
        Paneles.PanelActionLog.Show(action)
    End Sub

End Module
