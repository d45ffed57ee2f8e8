' Holds every parsed file of one project and derives project-wide lists from them. Parse collects
' the script and job files and parses each one into a ParsedFile once. The constructor sets up
' lazy values for model statements, keys, columns, workflows and defined names, each computed on
' first access and then reused. Keys and columns are built from ModelStatements, so reading them
' also computes it.
Imports Sydadex.Sql

Partial Public NotInheritable Class ProjectParseResult
    Public ReadOnly Property Root As IO.DirectoryInfo
    Public ReadOnly Property Files As List(Of ParsedFile)

    Public ReadOnly Property ModelStatements As List(Of ProjectModel)
        Get
            Return _ModelStatements.Value
        End Get
    End Property

    Public ReadOnly Property ModelKeys As List(Of ModelKey)
        Get
            Return _ModelKeys.Value
        End Get
    End Property

    Public ReadOnly Property ModelColumns As List(Of ModelColumn)
        Get
            Return _ModelColumns.Value
        End Get
    End Property

    Public ReadOnly Property Workflows As List(Of WorkflowFile)
        Get
            Return _Workflows.Value
        End Get
    End Property

    Public ReadOnly Property DefinedNames As HashSet(Of String)
        Get
            Return _DefinedNames.Value
        End Get
    End Property

    Private ReadOnly _ModelStatements As Lazy(Of List(Of ProjectModel)), _ModelKeys As Lazy(Of List(Of ModelKey))
    Private ReadOnly _ModelColumns As Lazy(Of List(Of ModelColumn)), _Workflows As Lazy(Of List(Of WorkflowFile))
    Private ReadOnly _DefinedNames As Lazy(Of HashSet(Of String))

    Public Sub New(root As IO.DirectoryInfo, files As IEnumerable(Of ParsedFile))
        Me.Root = root
        ' ToList runs the deferred ParsedFile.Parse calls from Parse here, once, so later reads of
        ' Files never parse again.
        Me.Files = files.ToList

        ' Model records of all files, where failed files add nothing, merged and sorted by name,
        ' path and line.
        _ModelStatements = New Lazy(Of List(Of ProjectModel))(Function() ModelStatementsCronoView.Sorted(Me.Files.SelectMany(Function(f) f.Models)))
        _ModelKeys = New Lazy(Of List(Of ModelKey))(Function() ModelKeysSydadexView.Keys(ModelStatements, Nothing))
        _ModelColumns = New Lazy(Of List(Of ModelColumn))(Function() ModelColumnsSydadexView.Columns(ModelStatements))
        _Workflows = New Lazy(Of List(Of WorkflowFile))(Function() WorkflowsCronoView.All(Me.Root, Me.Files))
        _DefinedNames = New Lazy(Of HashSet(Of String))(Function() DefinedNamesOf(Me.Files))
    End Sub

    Public Shared Function Parse(root As IO.DirectoryInfo) As ProjectParseResult
        Return Parse(root, ProjectCode(root))
    End Function

    Public Shared Function Parse(root As IO.DirectoryInfo, files As IEnumerable(Of IO.FileInfo)) As ProjectParseResult
        ' Each file's path is relative to root; for example, root folder proj and file
        ' proj/jobs/a.job give jobs/a.job.
        Return New ProjectParseResult(root, files.Select(Function(f) ParsedFile.Parse(f, IO.Path.GetRelativePath(root.FullName, f.FullName))))
    End Function

    ''' <summary>
    ''' The names the project's models define (their Name and ProcedureName, any case): a workflow's table or
    ''' procedure step must name one of them (WorkflowsCronoView.IsUndefinedStep).
    ''' </summary>
    Private Shared Function DefinedNamesOf(files As IEnumerable(Of ParsedFile)) As HashSet(Of String)
        Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each projectModel As ProjectModel In files.SelectMany(Function(f) f.Models.EmptyIfNull)
            If projectModel.Name IsNot Nothing Then names.Add(projectModel.Name)
            If projectModel.ProcedureName IsNot Nothing Then names.Add(projectModel.ProcedureName)
        Next
        Return names
    End Function

    ''' <summary>
    ''' Files come from root minus the directories that EtlConfig.ReadExcludedDirectories returns,
    ''' restricted to scripts and jobs. They are ordered by relative path ignoring case, so parsing
    ''' and view rows follow a stable order.
    ''' </summary>
    Public Shared Function ProjectCode(root As IO.DirectoryInfo) As List(Of IO.FileInfo)
        Return root.EnumerateProjectFiles(False, EtlConfig.ReadExcludedDirectories(root)).
                    Where(Function(f) f.IsScriptOrJob).
                    OrderBy(Function(f) IO.Path.GetRelativePath(root.FullName, f.FullName), StringComparer.OrdinalIgnoreCase).ToList
    End Function

    ''' <summary>
    ''' Matches by full path ignoring case; returns Nothing for a Nothing file, a file outside the
    ''' project, or a file whose parse failed.
    ''' </summary>
    Public Function StatementsOf([file] As IO.FileInfo) As List(Of IStatement)
        If [file] Is Nothing Then Return Nothing

        Return Files.FirstOrDefault(Function(f) f.File.FullName.Equals([file].FullName, StringComparison.OrdinalIgnoreCase))?.Statements
    End Function
End Class
