Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeSessionInformationItem

    ''' <summary>
    ''' Waits until the step and the steps started under it have stopped.
    ''' </summary>
    <Extension> Public Sub WaitIdle(item As SessionInformationItem)
        Do While item IsNot Nothing AndAlso IsBusy(item)
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Function IsBusy(item As SessionInformationItem) As Boolean
        Return item.IsRunning OrElse item.Items.Any(Function(child) IsBusy(child))
    End Function

End Module
