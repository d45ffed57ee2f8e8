' Runs a workflow as an engine action: it either calls a stored procedure, waits on its
' container's background tasks, or builds one child action per workflow item (or a single
' file-load action) and runs them in order. Children whose wait mode is Wait run inline, Nowait
' children start on this workflow's NoWaitTasks, and any other mode starts them on the root
' workflow's set. FileRoot ties a tree together: public constructors make an instance its own
' root, and children built in CreateActions share their parent's root. Errors from children marked
' Continue are swallowed but flagged on the root, which throws FinishedWithErrorsException only
' after all its tasks finish.
Imports Sydadex.Sql

<CategoryAttribute("Ejecución")>
<SDL("EXECUTE WORKFLOW")>
Public Class ExecuteWorkflowAction
    Inherits EngineAction
    Implements HiddenFeature

    <NoSerialize> Public Property Workflow As Workflow

    Private _File As FileLocation

    Public Property File As FileLocation
        Set(value As FileLocation)
            _File = value
            ' Setting File replaces Workflow with the workflow deserialized from that file, so the
            ' two stay in step.
            Workflow = _File.SydadexDeserialize(Of Workflow)()
        End Set
        Get
            Return _File
        End Get
    End Property
    Sub New()
        ' A top-level instance is its own root and has no Container.
        FileRoot = Me
    End Sub

    Sub New(wf As Workflow)
        Me.Workflow = wf
        FileRoot = Me
    End Sub

    ''' <summary>
    ''' Used only by CreateActions, so each child shares the parent's root and can reach the
    ''' parent's NoWaitTasks.
    ''' </summary>
    Private Sub New(wf As Workflow, container As ExecuteWorkflowAction)
        Me.Workflow = wf
        FileRoot = container.FileRoot
        Me.Container = container
    End Sub

    Private ReadOnly FileRoot As ExecuteWorkflowAction
    Private ReadOnly Container As ExecuteWorkflowAction
    ''' <summary>
    ''' Recreated on every Invoke; IsInterrupted on descendants reads it to stop after a background
    ''' failure.
    ''' </summary>
    Private NoWaitTasks As NoWaitTasks
    ''' <summary>
    ''' Only the root's flag is ever set, by ExecuteItem, and read at the end of Invoke.
    ''' </summary>
    Private HasContinuedErrors As Boolean

    Public Overrides Sub Invoke(engine As EngineContext)

        ' A procedure workflow runs only the procedure, passing the nearest logged ancestor's
        ' DbLogId as the first parameter when one exists; no sub-actions run.
        If ProcedureName IsNot Nothing Then
            Dim execProc = New ExecuteProcedureAction With {.Name = ProcedureName}
            Dim logId = LoggedAncestors.FirstOrDefault?.DbLogId
            If logId.HasValue Then
                execProc.Parameter1 = logId.Value.ToExpression(Of Long)
            End If

            execProc.Execute(engine)
            Exit Sub
        End If

        ' Blocks until the parent's background tasks finish; Container is set only for children,
        ' so this needs the item to have a parent.
        If WorkflowType = Sydadex.Sql.WorkflowType.NoWaitContainer Then
            Container.NoWaitTasks.Wait()
            Exit Sub
        End If

        NoWaitTasks = New NoWaitTasks
        HasContinuedErrors = False

        Try
            For Each action In SubActions()

                ' Stops starting new items once any workflow on the parent chain has a failed
                ' background task.
                If IsInterrupted Then
                    Exit For
                End If

                Dim eWf = TryCast(action, ExecuteWorkflowAction)
                ' Actions that are not workflows always run inline and never continue on error.
                Dim mode = If(eWf Is Nothing, Sydadex.Sql.WaitMode.Wait, eWf.WaitMode)
                Dim continueOnError = eWf IsNot Nothing AndAlso eWf.ErrorMode = Sydadex.Sql.ErrorMode.Continue

                If mode = Sydadex.Sql.WaitMode.Wait Then

                    ExecuteItem(action, continueOnError, engine)

                ElseIf mode = Sydadex.Sql.WaitMode.Nowait Then

                    NoWaitTasks.Start(action, Me, engine, continueOnError)

                Else

                    ' Tasks started on the root's set are awaited only when the root finishes, so
                    ' they may outlive this workflow.
                    FileRoot.NoWaitTasks.Start(action, Me, engine, continueOnError)

                End If

            Next
        Catch

            ' Waits for tasks already started before rethrowing the original error; errors from
            ' that wait are not allowed to replace it.
            CoreModule.Try(Sub() NoWaitTasks.WaitAll())

            Throw

        End Try

        NoWaitTasks.WaitAll()

        ' Continued errors are reported once, by the root, after every task has finished.
        If FileRoot Is Me AndAlso HasContinuedErrors Then
            Throw New FinishedWithErrorsException
        End If

    End Sub

    Friend ReadOnly Property IsInterrupted As Boolean
        Get
            Dim item As EngineAction = Me

            While item IsNot Nothing

                Dim wf = TryCast(item, ExecuteWorkflowAction)
                ' Ancestors that are not running have no NoWaitTasks and are skipped.
                If wf?.NoWaitTasks IsNot Nothing AndAlso wf.NoWaitTasks.HasFailed Then
                    Return True
                End If

                item = item.ParentAction
            End While

            Return False

        End Get
    End Property

    Friend Sub ExecuteItem(action As EngineAction, continueOnError As Boolean, engine As EngineContext)
        Try
            action.Execute(engine)
        Catch ex As Exception When continueOnError OrElse TypeOf ex.RelevantException Is FinishedWithErrorsException
            FileRoot.HasContinuedErrors = True
        End Try
    End Sub

    Private ReadOnly Property WorkflowType As WorkflowType
        Get
            Return Me.Workflow.WorkflowType
        End Get
    End Property

    Private ReadOnly Property WaitMode As WaitMode
        Get
            Return Workflow.WaitMode
        End Get
    End Property

    Private ReadOnly Property ErrorMode As ErrorMode
        Get
            Return Workflow.ErrorMode
        End Get
    End Property

    Private ReadOnly Property ProcedureName As String
        Get
            Return Workflow.ProcedureName
        End Get
    End Property

    <NoSerialize> Overrides ReadOnly Property ShortDescription As String
        Get
            ' LogText if it is not Nothing, otherwise the workflow's own description.
            Return If(Workflow.LogText, Workflow.ShortDescription)
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' A Table workflow shows the table's full name; a usable procedure name shows itself;
        ' otherwise, a File workflow named x gives "FILE x".
        Return If(Workflow.WorkflowType = Sydadex.Sql.WorkflowType.Table, Workflow.Table.FullName,
            If(ProcedureName?.MayBeProcedureName(), ProcedureName, {Workflow.WorkflowType.ToString.ToUpper, Workflow.Name}.JoinSpace))
    End Function

    Public Overrides ReadOnly Property ShouldSaveLog As Boolean
        Get
            ' Procedure workflows keep no log of their own; their log id comes from an ancestor.
            Return ProcedureName Is Nothing
        End Get
    End Property

    Friend Overrides Sub DbLogStart(engine As EngineContext)
        If ShouldSaveLog Then
            ' The log table is loaded before the base start, and only when this workflow logs.
            LoadLogTableIfRoot(engine)
        End If
        MyBase.DbLogStart(engine)
    End Sub

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' A File workflow yields exactly one action: a CSV bulk load or the action deserialized
        ' from the file.
        If WorkflowType = Sydadex.Sql.WorkflowType.File Then

            If Workflow.FileLocation.IsCSV Then
                Yield New BulkCsvAction(Workflow.FileLocation)
            Else
                Yield Workflow.FileLocation.CronoDeserializeAction
            End If

        Else

            ' No items yield no children, so Invoke only waits on an empty task set.
            For Each action In Workflow.WorkflowItems.EmptyIfNull
                Yield New ExecuteWorkflowAction(action, Me)
            Next

        End If

    End Function

End Class
