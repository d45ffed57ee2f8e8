' Finds workflow job files in a project, wraps each parsed root workflow in a WorkflowFile and
' exposes two views over them. WorkflowsCronoView.All collects the files and reuses ones already
' parsed. Its ToTable writes one row per workflow, with an ok or error status from Problem and a
' count of non-group steps. WorkflowStepsCronoView flattens each workflow tree into one row per
' step, numbered depth first and linked to its parent id.
Imports System.IO
Imports Sydadex.Sql

<Sql.Name("Crono$workflow_steps")>
Public Class WorkflowStepsCronoView
Inherits ProjectCodeCronoView
Implements StableCronoView

Public Const ViewName As String = "crono.workflow_steps"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const PathColumnName As String = "path"
Public Const StepIdColumnName As String = "step_id"
Public Const ParentIdColumnName As String = "parent_id"
Public Const StepTypeColumnName As String = "step_type"
Public Const NameColumnName As String = "name"
Public Const LogTextColumnName As String = "log_text"
Public Const IsNowaitColumnName As String = "is_nowait"
Public Const OnErrorColumnName As String = "on_error"

Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
        Dim result As New DataTable()
        result.AddColumn(Of String)(PathColumnName)
        result.AddColumn(Of Integer)(StepIdColumnName)
        ' Nullable so that top-level steps, which have no parent, can store DBNull.
        result.AddColumn(Of Integer?)(ParentIdColumnName)
        result.AddColumn(Of String)(StepTypeColumnName)
        result.AddColumn(Of String)(NameColumnName)
        result.AddColumn(Of String)(LogTextColumnName)
        result.AddColumn(Of Boolean)(IsNowaitColumnName)
        result.AddColumn(Of String)(OnErrorColumnName)
        Return result
    End Get
End Property

Public Overrides Function Table(project As ProjectParseResult) As DataTable
    Return ToTable(project.Workflows)
End Function

''' <summary>
''' Numbering restarts at 1 for each file, so step_id is unique only together with path. Ids follow
''' depth-first order. For example, a root with children A and B, where A has a child A1, gives root
''' 1, A 2, A1 3 and B 4, with parent ids empty, 1, 2 and 1.
''' </summary>
Public Shared Function ToTable(workflows As IEnumerable(Of WorkflowFile)) As DataTable
    Dim result = New WorkflowStepsCronoView().EmptyTable
    For Each entry In workflows
        Dim nextId = 1
        AddSteps(result, entry.Path, {entry.Workflow}, Nothing, nextId)
    Next
    Return result
End Function

''' <summary>
''' nextId is ByRef so the counter keeps advancing through every recursive call; passed by value,
''' sibling subtrees would reuse the same ids.
''' </summary>
Private Shared Sub AddSteps(dt As DataTable, path As String, steps As IEnumerable(Of Sql.Workflow), parentId As Integer?, ByRef nextId As Integer)
    For Each item In steps.EmptyIfNull
        Dim id = nextId
        nextId += 1

        ' Values follow EmptyTable's column order. is_nowait is true for every wait mode other
        ' than Wait, and on_error holds CONTINUE only for ErrorMode.Continue and STOP otherwise.
        dt.Rows.Add(
            path,
            id,
            If(parentId.HasValue, CObj(parentId.Value), DBNull.Value),
            item.WorkflowType.ToString.ToUpperInvariant,
            If(CObj(StepName(item)), DBNull.Value),
            If(CObj(item.LogText), DBNull.Value),
            item.WaitMode <> WaitMode.Wait,
            If(item.ErrorMode = ErrorMode.Continue, "CONTINUE", "STOP")
        )

        ' Children are added right after their parent and take this step's id as their parent id.
        AddSteps(dt, path, item.WorkflowItems, id, nextId)
    Next
End Sub

''' <summary>
''' Returns the full name of the referenced table or procedure, the file path, or a group's own
''' name. An empty group name and any other step type yield Nothing, which the row stores as DBNull.
''' </summary>
Private Shared Function StepName(item As Sql.Workflow) As String
    Select Case item.WorkflowType
        Case WorkflowType.Table
            Return item.Table?.FullName
        Case WorkflowType.Procedure
            Return item.Procedure?.FullName
        Case WorkflowType.File
            Return item.Path
        Case WorkflowType.Group
            Return If(String.IsNullOrEmpty(item.Name), Nothing, item.Name)
        Case Else
            Return Nothing
    End Select
End Function
End Class

''' <summary>
''' Pairs one root workflow with the file it came from and, for audited files, with an action that
''' runs it under an audit definition.
''' </summary>
Public Class WorkflowFile
Public ReadOnly Property File As FileInfo
Public ReadOnly Property Path As String
Public ReadOnly Property Workflow As Sql.Workflow
Public ReadOnly Property Job As AuditableAction

Public Sub New(file As FileInfo, path As String, workflow As Sql.Workflow, job As AuditableAction)
    Me.File = file
    Me.Path = path
    Me.Workflow = workflow
    Me.Job = job
End Sub

Public Shared Function FromStatements(file As FileInfo, path As String, header As String, statements As List(Of IStatement)) As WorkflowFile
    ' A WorkflowFile is built only from exactly one statement that is a workflow; any other input
    ' returns Nothing.
    If Not statements.Count = 1 OrElse Not TypeOf statements(0) Is Sql.Workflow Then Return Nothing
    Dim rootWorkflow As Sql.Workflow = DirectCast(statements(0), Sql.Workflow)
    Dim auditJob As AuditableAction = Nothing
    ' A non-empty header is read as YAML into an AuditDefinition; without one, Job stays Nothing
    ' and IsAudited is false.
    If header.NullIfEmpty IsNot Nothing Then
        auditJob = New AuditableAction(New ExecuteWorkflowAction(rootWorkflow), New YamlDictionary(header).YamlDeserialize(Of AuditDefinition))
    End If
    Return New WorkflowFile(file, path, rootWorkflow, auditJob)
End Function

Public ReadOnly Property IsAudited As Boolean
    Get
        Return Job IsNot Nothing
    End Get
End Property

''' <summary>
''' Falls back from the workflow's own name to the audit job's name and then to the file name
''' without its extension.
''' </summary>
Public ReadOnly Property Name As String
    Get
        If Not Workflow.Name.IsNullOrEmpty Then Return Workflow.Name
        If Job IsNot Nothing Then Return Job.Name
        Return File.NameWithoutExtension()
    End Get
End Property
End Class

<Sql.Name("Crono$workflows")>
Public Class WorkflowsCronoView
Inherits ProjectCodeCronoView
Implements StableCronoView

Public Const ViewName As String = "crono.workflows"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const NameColumnName As String = "name"
Public Const PathColumnName As String = "path"
Public Const StatusColumnName As String = "status"
Public Const IsAuditedColumnName As String = "is_audited"
Public Const StepsCountColumnName As String = "steps_count"
Public Const JobNameColumnName As String = "job_name"
Public Const ModifiedAtColumnName As String = "modified_at"
Public Const FullPathColumnName As String = "full_path"

Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
        Dim result As New DataTable()
        result.AddColumn(Of String)(NameColumnName)
        result.AddColumn(Of String)(PathColumnName)
        result.AddColumn(Of String)(StatusColumnName)
        result.AddColumn(Of Boolean)(IsAuditedColumnName)
        result.AddColumn(Of Integer)(StepsCountColumnName)
        result.AddColumn(Of String)(JobNameColumnName)
        result.AddColumn(Of DateTime)(ModifiedAtColumnName)
        result.AddColumn(Of String)(FullPathColumnName)
        Return result
    End Get
End Property

Public Overrides Function Table(project As ProjectParseResult) As DataTable
    Return ToTable(project.Workflows, project.DefinedNames)
End Function

Public Shared Function All(root As DirectoryInfo) As List(Of WorkflowFile)
    Return All(root, New List(Of ParsedFile)())
End Function

Public Shared Function All(root As DirectoryInfo, parsed As IEnumerable(Of ParsedFile)) As List(Of WorkflowFile)
    ' The cache is keyed on full path, ignoring case; duplicate paths in parsed make ToDictionary
    ' throw an ArgumentException.
    Dim cache = parsed.ToDictionary(Function(f) f.File.FullName, StringComparer.OrdinalIgnoreCase)
    Dim result As New List(Of WorkflowFile)()

    Dim files = root.EnumerateProjectFiles(True, EtlConfig.ReadExcludedDirectories(root)).Where(Function(f) f.Is(FileExtensions.job))

    ' Sorting by full path, ignoring case, gives a stable row order; files missing from the cache
    ' are parsed here with a path relative to root.
    For Each projectFile In files.OrderBy(Function(f) f.FullName, StringComparer.OrdinalIgnoreCase)
        Dim found As ParsedFile = Nothing
        If Not cache.TryGetValue(projectFile.FullName, found) Then
            found = ParsedFile.Parse(projectFile, IO.Path.GetRelativePath(root.FullName, projectFile.FullName))
        End If
        If found.Workflow IsNot Nothing Then
            result.Add(found.Workflow)
        End If
    Next

    Return result
End Function

Public Shared Function ToTable(workflows As IEnumerable(Of WorkflowFile), definedNames As HashSet(Of String)) As DataTable
    Dim result = New WorkflowsCronoView().EmptyTable
    ' Status is error when Problem reports anything. job_name is DBNull for workflows without an
    ' audit job, and modified_at is the file's last write time.
    For Each job In workflows
        Dim status = If(Problem({job.Workflow}, definedNames) Is Nothing, "ok", "error")
        ' Counts every item AllItems returns except groups; for example, one group, two procedure
        ' steps and one file step give 3.
        Dim stepsCount = job.Workflow.AllItems().Count(Function(item) Not item.WorkflowType = WorkflowType.Group)
        result.Rows.Add(job.Name, job.Path, status, job.IsAudited, stepsCount, If(CObj(job.Job?.Name), DBNull.Value), job.File.LastWriteTime, job.File.FullName)
    Next
    Return result
End Function

''' <summary>
''' Collects the distinct names of files referenced by File steps that do not exist, comparing names
''' case-sensitively, and returns Nothing when there are none.
''' </summary>
Public Shared Function Problem(roots As IEnumerable(Of Sql.Workflow)) As String
    ' Referencias a un fichero. El fichero debe existir
    Dim i = roots.SelectMany(Function(w) w.AllItems()).
                  Where(AddressOf IsMissingFile).
                  Select(Function(item) item.FileLocation().FileName).Distinct().
                  ToList()
    If i.Count = 0 Then Return Nothing
    Return String.Format(Language.Literals.TheWorkflowUsesFilesThatDoNotExistColonParameter, String.Join(", ", i))
End Function

''' <summary>
''' Joins the missing-file message and the undefined-name message with "; ", and returns Nothing
''' only when both checks find nothing; undefined names are de-duplicated ignoring case.
''' </summary>
Public Shared Function Problem(roots As IEnumerable(Of Sql.Workflow), definedNames As HashSet(Of String)) As String
    Dim problems = New List(Of String)()

    Dim p = Problem(roots)
    If p IsNot Nothing Then problems.Add(p)

    ' Referencias a tablas y procedimientos. El procedimiento o la tabla deben estar definidos
    Dim i = roots.SelectMany(Function(w) w.AllItems()).
                  Where(Function(item) IsUndefinedStep(item, definedNames)).
                  Select(Function(item) item.DisplayName()).Distinct(StringComparer.OrdinalIgnoreCase).
                  ToList()

    If i.Count > 0 Then
        problems.Add(String.Format(Language.Literals.TheWorkflowUsesTablesOrProceduresThatTheProjectDoesNotDefineColonParameter, String.Join(", ", i)))
    End If

    If problems.Count = 0 Then Return Nothing
    Return String.Join("; ", problems)
End Function

''' <summary>
''' Only File steps are checked, and their location must exist at the moment the check runs.
''' </summary>
Public Shared Function IsMissingFile(item As Sql.Workflow) As Boolean
    Return item.WorkflowType = WorkflowType.File AndAlso
           Not item.FileLocation.Exists()
End Function

''' <summary>
''' Table and Procedure steps are both looked up by ProcedureName, using whatever comparer
''' definedNames was built with; other step types never count as undefined.
''' </summary>
Public Shared Function IsUndefinedStep(item As Sql.Workflow, definedNames As HashSet(Of String)) As Boolean
    Return (item.WorkflowType = WorkflowType.Table OrElse item.WorkflowType = WorkflowType.Procedure) AndAlso
               Not definedNames.Contains(item.ProcedureName)
End Function
End Class
