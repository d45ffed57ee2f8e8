Imports System.Runtime.CompilerServices

Public Module ExtensionesDeSharedContext

    ''' <summary>
    ''' The views write their progress through TranspileContext.EngineContext, an ISharedContext: the engine's own
    ''' context (ValmeZo's EngineContext) writes the text to the running action's log; a context without a
    ''' WriteText(String) of its own writes nowhere.
    ''' </summary>
    <Extension> Public Sub WriteText(context As ISharedContext, text As String)
        If context Is Nothing Then Return
        context.GetType.GetMethod("WriteText", {GetType(String)})?.Invoke(context, {text})
    End Sub

End Module
