' Runs engine actions singly, as a sequence with progress messages, or in parallel. Sequential
' runs share one EngineContext. Parallel runs give each action its own clone of the template
' context. TryGetWorkflow unwraps an action to find the workflow it runs.
Imports Sydadex.Sql

Public Module ExtensionesDeEngineActions
  <System.Runtime.CompilerServices.Extension>
  Public Sub TryExecute(ByVal action As EngineAction,
                        ByVal engine As EngineContext)
    ' The execution is routed through the module's [Try] helper.
    [Try](Sub() engine.Execute(action))
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Sub Execute(ByVal action As EngineAction, engine As EngineContext)
    engine.Execute(action)
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Sub ExecuteDefault(ByVal action As EngineAction)
    ' Runs against a newly created EngineContext.
    Execute(action, New EngineContext())
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Sub Execute(ByVal actions As IEnumerable(Of EngineAction), engine As EngineContext)
    Dim i = 0
    Dim t1 = Date.Now
    ' Materialized once so the count used for percentages matches the items iterated.
    Dim actionList = actions.ToList()
    If engine IsNot Nothing Then
      engine.WriteText(String.Format(Language.Literals.TheExecutionOfParameterActionsBegins, actionList.Count))
    End If
    For Each action In actionList
      i += 1
      ' Progress text is written only when an engine exists, but the action still receives the
      ' engine even if it is Nothing.
      action.Execute(engine)
      ' Percentage is i divided by total. For example, 3 of 8 gives 0.375, shown by "P1" as about
      ' 37.5 %, along with the seconds elapsed since t1.
      If engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ExecutedParameterActionsParameterBetweenParenthesesInParameterS, i, (i / actionList.Count).ToString("P1"), t1.SecondsElapsed(2).ToString("N0")))
    Next
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Sub ExecuteSubActions(ByVal parentAction As EngineAction, ByVal actionsToExecute As IEnumerable(Of EngineAction), ByVal maxDegreeOfParallelism As Integer, ByVal parallelExecution As Boolean, ByVal engine As EngineContext)
    If parallelExecution Then
      ' Only the parallel branch links each sub-action to parentAction. Sequential sub-actions
      ' keep whatever ParentAction they had.
      actionsToExecute.ForEach(Sub(action) action.ParentAction = parentAction)
      ExecuteParallel(actionsToExecute, maxDegreeOfParallelism, engine)
    Else
      Execute(actionsToExecute, engine)
    End If
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Sub ExecuteParallel(ByVal actions As IEnumerable(Of EngineAction), ByVal degreeOfParallelism As Integer, engineTemplate As EngineContext)
    Dim engine = engineTemplate
    If engine IsNot Nothing Then engine.WriteText(Language.Literals.StartsParallelExecutionOfNumberSignBulks.ReplaceNumeral(CStr(actions.Count())))
    actions.Select(
        Function(action As EngineAction) As System.Action
          ' Each action gets its own Clone of the context when it runs, so parallel actions do not
          ' share one context instance.
          Return Sub() action.Execute(engine.Clone())
        End Function
      ).ExecuteParallel(degreeOfParallelism)
    If engine IsNot Nothing Then engine.WriteText(Language.Literals.ParallelExecutionEnds)

  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Function TryGetWorkflow(ByVal action As EngineAction) As Workflow
    If TypeOf action Is AuditableAction Then
      ' Unwraps only one AuditableAction layer and returns its inner action's workflow. Any other
      ' action type yields Nothing.
      With action.Cast(Of AuditableAction)()
        If TypeOf .Action Is ExecuteWorkflowAction Then Return .Action.Cast(Of ExecuteWorkflowAction)().Workflow
      End With
    ElseIf TypeOf action Is ExecuteWorkflowAction Then
      Return action.Cast(Of ExecuteWorkflowAction)().Workflow
    End If
    Return Nothing
  End Function
End Module
