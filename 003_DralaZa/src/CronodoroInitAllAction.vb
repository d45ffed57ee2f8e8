' Engine action that calls InitAll on the default client; ToString gives the action's display text
' from Literals.
Imports ValmeZo
Imports ValmeZo.Config
Imports ValmeZo.Language

Public Class CronodoroInitAllAction

    Inherits EngineAction

    Public Overrides Sub Invoke(engine As EngineContext)
        CronodoroClient.DefaultClient().InitAll()
    End Sub

    Public Overrides Function ToString() As String
        Return Literals.CreateCronodoroDatabase
    End Function

End Class
