' Runs a configured list of engine actions as one action, either one after another or at the same
' time with one parallel branch per sub-action. CreateActions copies Actions into a list, and both
' Invoke and ToString read that list through SubActions. The Logger marks the start and end of a
' parallel run.
Imports Sydadex.Sql

<Sql.SDL("EXECUTE ACTIONS")>
<Category("Ejecución")>
Public Class ExecuteActionsAction
    Inherits EngineAction
    Implements Sql.HiddenFeature

    Public Property Name() As String

    Public Property Actions As IEnumerable(Of EngineAction)

    ''' <summary>
    ''' When True, Invoke runs the sub-actions in parallel. The default False runs them in their
    ''' listed order.
    ''' </summary>
    Public Property ParallelExecution As Boolean = False

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return Me.Actions.ToList
    End Function

    Public Overrides Function ToString() As String
        ' A non-empty Name takes priority. Otherwise the text reports the mode and the number of
        ' sub-actions.
        If Not Name.IsNullOrEmpty Then Return Name
        If ParallelExecution Then
            Return String.Format(Language.Literals.ParallelExecutionParenthesesParameterActions, Me.SubActions.Count)
        Else
            Return String.Format(Language.Literals.SequentialExecutionParenthesesParameterActions, Me.SubActions.Count)
        End If
    End Function

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        If Not Me.ParallelExecution Then
            Me.SubActions.Execute(engine)
        Else
            Me.Logger.WriteLine(Language.Literals.StartsParallelExecutionOfNumberSignBulks.ReplaceNumeral(Me.SubActions.Count))
            Threading.Tasks.Parallel.ForEach(Me.SubActions,
                                             Sub(sub_action As EngineAction)
                                                 ' Each parallel branch gets a fresh EngineContext
                                                 ' that carries only the Connection, Catalogs and
                                                 ' Environment of the original. Other members of the
                                                 ' original context are not passed to the branches.
                                                 Dim engine_copy As New EngineContext With {.Connection = engine.Connection, .Catalogs = engine.Catalogs, .Environment = engine.Environment}
                                                 sub_action.Execute(engine_copy)
                                             End Sub)
            Me.Logger.WriteLine(Language.Literals.ParallelExecutionEnds)
        End If
    End Sub


End Class
