' Models a workflow as a tree of nodes, each being a file, procedure, table, wait or nested
' workflow. Code renders a node as script text. A node with child items becomes a parenthesized
' block whose children are rendered recursively, while a node without children renders a single
' form chosen by its type. AllItems walks the tree depth-first, parent before children.
' AssignLogTexts uses that walk order to give each node its log label.
Imports System.Runtime.CompilerServices

Public Class Workflow
    Inherits ActionStatement
    Implements IWithSourceLocation
    Implements IShortDescription
    Public Property Name As String
    Public Property WaitMode As WaitMode = WaitMode.Wait
    Public Property ErrorMode As ErrorMode = ErrorMode.OnErrorStop
    Public Property WorkflowType As WorkflowType
    Public Property Table As IIdentifier
    Public Property Procedure As IIdentifier
    Public Property Path As String
    Public Property SourceFileLocation As ISharedLocation Implements IWithSourceLocation.SourceFileLocation
    Public Property LogText As String
    Public Property WorkflowItems As List(Of Workflow) = New List(Of Workflow)
    Public Overrides ReadOnly Property Items As IEnumerable(Of IStatement)
        Get
            Return WorkflowItems
        End Get
    End Property
    Friend Sub New(path As String)
        Me.New(WorkflowType.File)
        Me.Path = path
        ' The name is the last slash-separated segment of the path, wrapped in single quotes.
        Me.Name = path.SplitSlashes.Last.EntrecomillaSimple
    End Sub
    Public Sub New(type As WorkflowType)
        MyBase.New(InstructionType.Workflow)
        Me.WorkflowType = type
    End Sub
    Friend Sub New(table As TableName, workflowType As WorkflowType)
        Me.New(workflowType)
        Me.Table = table
    End Sub
    Friend Sub New(proc As ProcedureName)
        Me.New(WorkflowType.Procedure)
        Me.Procedure = proc
    End Sub

    Friend Overrides Function RenreVoCode(Config As Config) As SqlString
        Return Code(Config)
    End Function
    'Code de un workflow
    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New Text.StringBuilder
        If WaitMode = WaitMode.NoWait Then
            sb.Append("NOWAIT ")
        ElseIf WaitMode = WaitMode.NoWaitGlobal Then
            sb.Append("NOWAIT GLOBAL ")
        End If

        ' Child items take precedence over the type, so a File node that has children renders as a
        ' "FILE 'name' (...)" block rather than a FILE path line.
        If WorkflowItems.IsNullOrEmpty = False Then
            ' When there is no name, the empty name leaves two adjacent spaces, and
            ' RemoveDoubleSpaces collapses them, giving "WORKFLOW (".
            sb.AppendLine($"{WorkflowType.ToString.ToUpper} {(Name?.EntrecomillaSimple).EmptyIfNull} (".RemoveDoubleSpaces(" "))
            ' Each child is rendered recursively, the results are joined with commas across lines,
            ' and the whole list is indented.
            sb.AppendLine(WorkflowItems.Select(Function(i) i.Code(config)).JoinCommaLines.Tabulado)
            sb.Append(")")
        ElseIf WorkflowType = WorkflowType.File Then
            sb.Append($"FILE {Path.EntrecomillaSimple}")
        ElseIf WorkflowType = WorkflowType.Procedure Then
            sb.Append($"PROCEDURE {Procedure.FullName}")
        ElseIf WorkflowType = WorkflowType.Table Then
            sb.Append($"{Table.FullName}")
        ElseIf WorkflowType = WorkflowType.Wait Then
            sb.Append("WAIT")
        End If

        If Me.ErrorMode = Global.Sydadex.Sql.ErrorMode.OnErrorContinue Then
            sb.Append(" ON ERROR CONTINUE")
        End If
        Return sb.ToString
    End Function

    Public ReadOnly Property ProcedureName As String
        Get
            If WorkflowType = WorkflowType.Procedure Then Return Procedure.FullName
            ' A table node reports the full name of its table's default load procedure.
            If WorkflowType = WorkflowType.Table Then Return Table.DefaultLoadProcedureNameIdentifier.FullName
            Return Nothing
        End Get
    End Property

    Public Iterator Function AllItems() As IEnumerable(Of Workflow)
        Yield Me
        ' Each child expands to its own AllItems, so the walk is depth-first with each parent
        ' before its children.
        For Each w In WorkflowItems.EmptyIfNull.SelectMany(Function(i) i.AllItems)
            Yield w
        Next
    End Function

    Friend Sub AssignLogTexts(fileName As String)
        Dim fileCounter As Integer
        Dim waitCounter As Integer

        For Each w In AllItems()
            ' The root is named after the file only when it has no name and a file name is given.
            ' That branch skips the counters, so numbering starts with its descendants.
            If w Is Me AndAlso w.Name.IsNullOrEmpty AndAlso Not fileName.IsNullOrEmpty Then
                LogText = $"WORKFLOW {fileName}"
                Continue For
            End If

            Select Case w.WorkflowType
                Case WorkflowType.Table, WorkflowType.Procedure
                    w.LogText = w.ProcedureName
                Case WorkflowType.File
                    w.LogText = $"FILE {w.Name}"
                Case WorkflowType.Wait
                    ' Counters advance in walk order. For example, children wait, unnamed
                    ' workflow, wait are labelled "WAIT #1", "WORKFLOW #1" and "WAIT #2".
                    waitCounter += 1
                    w.LogText = $"WAIT #{waitCounter}"
                Case WorkflowType.Workflow
                    If w.Name.IsNullOrEmpty Then
                        fileCounter += 1
                        w.LogText = $"WORKFLOW #{fileCounter}"
                    Else
                        w.LogText = $"WORKFLOW {w.Name}"
                    End If
            End Select
        Next
    End Sub
#Region "IShortDescription"
    Public ReadOnly Property ShortDescription As String Implements IShortDescription.ShortDescription
        Get
            ' For table nodes this returns the table name itself, not the load procedure name that
            ' ProcedureName would return.
            If WorkflowType = WorkflowType.Table Then Return Table.FullName
            If ProcedureName IsNot Nothing Then Return ProcedureName
            Return {WorkflowType.ToString.ToUpper, Me.Name}.JoinSpace
        End Get
    End Property
#End Region
End Class
