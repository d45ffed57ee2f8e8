Imports Sydadex
Imports Sydadex.Sql

''' <summary>
''' <uxd>
''' Definir el {{Querying:la acción}} de ejecución asíncrona 
''' </uxd>
''' Ejecutar la acción <paramref name="action"/> de forma asíncrona sin espera de completarse.
''' </summary>
<SDL("ASYNC EXECUTION")>
<Category("Ejecución")>
Public Class AsyncExecution : Inherits EngineAction

#Disable Warning
  Public Property Action As EngineAction
#Enable Warning

  Public Sub New()
  End Sub

  Public Sub New(action As EngineAction)
    Me.Action = action
  End Sub

  Protected Overrides Sub Invoke(jobEngine As EngineContext, logger As CronoLogger)
    ' Cleared while the background work starts so no context is in effect when it is queued; the
    ' saved one is restored at the end.
    Dim currentContext = System.Threading.SynchronizationContext.Current
    System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
    ' The background task runs on a clone of jobEngine, and this method returns without waiting
    ' for it.
    Dim engineForBackgroundTask = jobEngine.Clone()
    jobEngine.SydadexSerialize()
    Helper.RunInBackground(
      Sub()
        Try
          engineForBackgroundTask.Execute(Me.Action)
        Catch ex As Exception
        End Try
      End Sub)
    System.Threading.SynchronizationContext.SetSynchronizationContext(currentContext)
  End Sub

End Class
