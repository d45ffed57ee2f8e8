' Engine action named LOAD JOB EVENTS, filed under Ejecución; it declares no members of its own.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("LOAD JOB EVENTS")>
<Category("Ejecución")>
Public Class LoadJobEventsAction
    Inherits EngineAction

End Class
