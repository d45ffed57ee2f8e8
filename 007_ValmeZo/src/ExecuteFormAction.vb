' Runs each statement in Action, in order, as its own ExecuteNonQueryAction against the engine.
Imports Sydadex.Sql

<SDL("FORM ACTION")>
<Category("Obsoleto")>
Public Class ExecuteFormAction
    Inherits EngineAction

    Public Property Action As IEnumerable(Of IStatement)

    Public Property Target As String

    Public Sub New()
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        For Each exp In Action
            Dim execret As New ExecuteNonQueryAction(exp)
            execret.Execute(engine)
        Next
    End Sub

End Class
