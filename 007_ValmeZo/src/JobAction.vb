' Runs a job as a main action wrapping the job's actions, followed by a final action that runs
' even when the main one fails. CreateActions builds MainAction and FinalAction, linking the final
' action back to the job. Invoke uses both fields, so CreateActions must have run before it.
' Invoke registers the event id and log id as parse variables, logs the actions, rejects null
' entries, signals the start, evaluates the condition, and then runs the main action.
Imports Sydadex.Sql

''' <summary>
''' representa un tarea de CRONO
''' </summary>
Public Class JobAction
    Inherits EngineAction

    Public MainAction As EngineAction

    Public FinalAction As JobFinalAction

    Public Property Name As String = "JobName"

    ''' <summary>
    ''' La definición del Job original
    ''' </summary>
    <NoSerialize>
    Public Property JobDefinition As JobDefinition

    Public Property Condition As IExpression(Of Boolean)

    <ContentAttribute>
    Public Property Actions As IEnumerable(Of EngineAction)

    Public Sub New()
        Me.JobDefinition = New JobDefinition With {
            .SaveToNorteren = False
        }
    End Sub

    ''' <summary>
    ''' Wraps a single action; the name falls back to "JobName" when the definition's JobName is
    ''' null.
    ''' </summary>
    Public Sub New(action As EngineAction, jobDefinition As JobDefinition)
        Me.Actions = New EngineAction() {action}

        Me.JobDefinition = jobDefinition
        Me.Name = jobDefinition.JobName.IfIsNull(Me.Name)
        Me.Condition = jobDefinition.Condition
    End Sub

    Public Overrides Function LogAction() As EngineAction
        Return MainAction
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The variable is registered before the job starts. Its expression is refreshed after
        ' JobStarted, because the event id comes from the final action and reads "n.a." while it
        ' has none.
        Dim eventIdVariable = New SqlVariable("NorterenEventId", NorterenEventId)
        engine.AddParseVariable(eventIdVariable)

        If DbLogId IsNot Nothing Then _
            engine.AddParseVariable(New SqlVariable("LogId", DbLogId.Value))

        Logger.WriteImportantInfo($"Job name: {Me.Name}")

        Logger.WriteLine($"Actions: ")

        Logger.WriteLine(ActionDescription())

        ' An empty or missing action list is only logged, but a null entry throws before the job
        ' starts.
        If Actions.IsNullOrEmpty Then
            Logger.WriteImportantInfo($"  {Language.Literals.ThisJobHasNoActionDefined}")
        Else
            If Actions.ContainsNull() Then Throw New CronoException(Language.Literals.UnknownActionExists)
        End If

        Logger.WriteLine(String.Empty)

        Try
            Me.FinalAction.JobStarted(engine)

            eventIdVariable.Expression = NorterenEventId.CreateExpression()

            ' A missing condition means the main action always runs.
            If Condition Is Nothing OrElse Condition.Evaluate(engine) Then
                Me.MainAction.Execute(engine)
            Else
                Me.Logger.WriteLine($"{Language.Literals.TheExecutionConditionIsNotMet}")
            End If

        Finally
            ' Because this runs in Finally, the final action executes whether the main action
            ' succeeded, threw, or was skipped by the condition.
            Me.FinalAction.Cast(Of EngineAction)().Execute(engine)
        End Try
    End Sub

    Public Overrides Function ToString() As String
        Return Name.IfIsNull(MyBase.ToString)
    End Function

    Public ReadOnly Property NorterenEventId As String
        Get
            Return (FinalAction?.NorterenEventId).IfIsNull("n.a.")
        End Get
    End Property

    Friend Overrides Sub DbLogStart(engine As EngineContext)
        ' Only a top-level job loads the log table info and sets its children before the base
        ' logging starts.
        If Me.Parent Is Nothing Then
            LogTable = engine.Connection.GetLogTableInfo()

            SetChilds()
        End If

        MyBase.DbLogStart(engine)
    End Sub

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Me.MainAction = New ExecuteActionsAction With {
            .Actions = Me.Actions
        }

        Yield Me.MainAction

        Me.FinalAction = New JobFinalAction With {
            .Job = Me
        }

        Yield Me.FinalAction
    End Function
End Class
