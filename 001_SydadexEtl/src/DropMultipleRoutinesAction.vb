' Drops a set of routines by running each routine's DropSql as a non-query, executing the
' sub-actions one at a time through the engine.
Imports ValmeZo
Imports Sydadex.Sql

Public Class DropMultipleRoutinesAction
    Inherits EngineAction
    Private Readonly RoutineList As IEnumerable(Of RoutineInfo)

    Public Sub New(routines As IEnumerable(Of RoutineInfo))
        Me.RoutineList = routines
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Each drop goes to engine.Execute separately, in the order of RoutineList.
        For Each action In SubActions()
            engine.Execute(action)
        Next
    End Sub

    Public Overrides Function ToString() As String
        ' RoutineList is enumerated both here and in CreateActions, so a lazy source is evaluated
        ' again each time.
        Return String.Format(ValmeZo.Language.Literals.DeleteParameterProcedures, RoutineList.Count)
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        For Each routine In RoutineList
            Yield New ExecuteNonQueryAction(routine.DropSql, Nothing)
        Next
    End Function
End Class
