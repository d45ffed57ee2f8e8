Imports System.Runtime.CompilerServices
Imports DorsaVel.Controls

Public Module ExtensionesDeTabsResultItem

    ''' <summary>
    ''' The tab that best shows how a run ended: its rows when it gave tables and did not fail, else its messages.
    ''' </summary>
    <Extension>
    Public Function BestTabResult(action As ExecuteSydadexEtlCodeAction) As TabsResultItem
        If action Is Nothing OrElse action.IsError Then Return TabsResultItem.Messages
        Return If(action.Tables.Count > 0, TabsResultItem.Result, TabsResultItem.Messages)
    End Function

End Module
