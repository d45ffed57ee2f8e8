' Builds an ordered deployment of stored-procedure creation statements, with each one run as its
' own ExecuteInstructionAction. The procedure list comes from a workflow resolved through the
' project, from a project deployment's parsed instructions, or from one procedure statement.
' OrderedProcedures orders them greedily: each pass yields the remaining procedure whose
' referenced tables are main tables of the fewest other remaining procedures.
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployProceduresAction
    Inherits EngineAction

    Private Readonly Procedures As List(Of ICreateProcedure)

    Private Sub New(source As IEnumerable(Of ICreateProcedure))
        Me.Procedures = source.ToList
    End Sub

    Public Sub New(proj As Proyecto, workflow As Workflow)
        ' Workflow items without a procedure name are skipped, and names the project cannot
        ' resolve yield Nothing, which SkipNulls drops.
        Dim sprocs = workflow.AllItems.Where(Function(wf) wf.ProcedureName IsNot Nothing).
            Select(Function(wf) New With {wf, .proc = proj.BuscarProcedimiento(wf.ProcedureName)}).
            Select(Function(e) e.proc?.ProcedureInstruction).SkipNulls.ToList
        Procedures = sprocs
    End Sub

    Public Sub New(deploy As DeployProjectAction)
        Me.New(deploy.Instructions.OfType(Of ICreateProcedure))
    End Sub

    Public Sub New(proc As ProcedureStatementInfo)
        Me.New(proc.AllProcedureInstruction)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        SubActions().Execute(engine)
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Dim ordered = OrderedProcedures()
        Return ordered.Select(Of ExecuteInstructionAction)(Function(proc) New ExecuteInstructionAction(proc))
    End Function

    Public Function ReferencesCount(p As ICreateProcedure, items As IEnumerable(Of ICreateProcedure)) As Integer
        Dim maintables = p.ReferencedTables.ToList
        ' Counts the other procedures that own (as a main table) any table p references, e.g. p
        ' referencing T with one other procedure whose main table is T gives 1.
        Return items.Where(Function(item) item.MainTables.ContainsAny(maintables)).Count
    End Function

    Public Iterator Function OrderedProcedures() As IEnumerable(Of ICreateProcedure)
        ' Sorting by full name first makes ties in the stable OrderBy below fall back to name
        ' order.
        Dim config = Procedures.OrderBy(Function(p) p.Name.FullName).ToList
        Do While config.IsNotEmpty
            ' The count is recomputed against only the procedures still left, so removing one can
            ' lower the counts of the rest.
            Dim proc = config.OrderBy(Function(c) ReferencesCount(c, config.ExceptOne(c))).First
            Yield proc
            config.Remove(proc)
        Loop
    End Function

    Public Overrides Function ToString() As String
        Return String.Format(ValmeZo.Language.Literals.DeployParameter, ValmeZo.Language.Literals.Procedures.ToLower)
    End Function

End Class
