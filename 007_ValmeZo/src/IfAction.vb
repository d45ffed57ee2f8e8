' Evaluates Condition against the engine and runs the nested Actions only when it is true, logging
' which branch was taken.
Imports Sydadex.Sql

<SDL("IF")>
<Category("Programación")>
Public Class IfAction
    Inherits EngineAction

    <Content>
    Public Property Actions As IEnumerable(Of EngineAction)

    Public Property Condition As IExpression(Of Boolean)

    Public Sub New()
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Both properties are validated before evaluation, so missing Actions raise even when the
        ' condition would be false.
        If Condition Is Nothing Then Throw New SydadexException(Language.Literals.NullConditionExceptionMessage)
        If Actions Is Nothing Then Throw New SydadexException(Language.Literals.NullActionsToExecuteExceptionMessage)

        If Condition.Evaluate(engine) Then
            Me.Logger.WriteLine(Language.Literals.ConditionIsMetActionsWillBeExecuted)
            Actions.Execute(engine)
        Else
            Me.Logger.WriteLine(Language.Literals.ConditionNotMet)
        End If

    End Sub

End Class
