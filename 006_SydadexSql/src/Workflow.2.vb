''' <summary>
''' Represents a tree of workflow nodes, where each node is a file, a procedure, a table or a group
''' of child workflows. Code renders a node with children as TYPE 'name' ( children ), with the
''' children indented one per line, and renders a leaf by its type. AllItems flattens the tree
''' parent-first. ProcedureName and ShortDescription derive display text from the same type, table
''' and procedure fields.
''' </summary>
Public Class Workflow
    Inherits ActionStatement
    Implements IShortDescription, IWithSourceLocation

    Public Property Name As String Implements IShortDescription.Name
    Public Property WorkflowType As WorkflowType
    Public Property Table As IIdentifier
    Public Property Procedure As IIdentifier
    Public Property Path As String

    Public Overloads Property SourceLocation As ISharedLocation Implements IWithSourceLocation.SourceLocation

    Public Property WorkflowItems As List(Of Workflow)

    Public Overrides ReadOnly Property Items() As IEnumerable(Of IStatement)
        Get
            Return Me.WorkflowItems
        End Get
    End Property

    Friend Sub New(path As String)
        Me.New(WorkflowType.File)
        Me.Path = path
        ' Name is the last segment SplitSlashes returns for the path, in single quotes.
        Me.Name = path.SplitSlashes.Last().EntrecomillaSimple
    End Sub

    Public Sub New(type As WorkflowType)
        MyBase.New(InstructionType.Workflow)
        ' The children list is created here, so nodes built through any constructor start with an
        ' empty list, not Nothing.
        Me.WorkflowItems = New List(Of Workflow)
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
        ' Returns Nothing; Code below is the rendering that produces text.
        Return Nothing
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        'Si tiene elementos, pintarlos
        Dim res As New System.Text.StringBuilder
        ' Children take precedence over the type, so a File node that has children renders as a
        ' group. When Name is Nothing, the doubled space it leaves is collapsed by
        ' RemoveDoubleSpaces.
        If Not WorkflowItems.IsNullOrEmpty() Then 'Array
            'Acción
            res.AppendLine($"{Me.WorkflowType.ToString.ToUpper} {Me.Name?.EntrecomillaSimple} (".RemoveDoubleSpaces(" "))
            'Items
            res.AppendLine((From i In WorkflowItems Select i.Code(config)).JoinCommaLines.Tabulado())
            res.Append(")")
        ElseIf Me.WorkflowType = WorkflowType.File Then
            res.Append($"FILE {Me.Path.EntrecomillaSimple()}")
        ElseIf Me.WorkflowType = WorkflowType.Procedure Then
            res.Append($"PROCEDURE {Me.Procedure.FullName}")
        ElseIf Me.WorkflowType = WorkflowType.Table Then
            res.Append(Me.Table.FullName)
        End If
        Return res.ToString()
    End Function

    Public ReadOnly Property ProcedureName As String
        Get
            If Me.WorkflowType = WorkflowType.Procedure Then
                Return Me.Procedure.FullName
            Else
                If Me.WorkflowType = WorkflowType.Table Then
                    ' A Table node reports its table's default load procedure; any type other than
                    ' Procedure or Table yields Nothing.
                    Return Me.Table.DefaultLoadProcedureNameIdentifier.FullName
                End If
            End If
            Return Nothing
        End Get
    End Property

    Iterator Public Function AllItems() As IEnumerable(Of Workflow)
        Yield Me
        ' EmptyIfNull covers WorkflowItems being set to Nothing through its public setter.
        ' Recursion yields each subtree after its parent, depth first.
        For Each i As Workflow In Me.WorkflowItems.EmptyIfNull.SelectMany(Function(w) w.AllItems)
            Yield i
        Next
    End Function

    Public ReadOnly Property ShortDescription As String Implements IShortDescription.ShortDescription
        Get
            ' Checks run in order: the table name for a Table node, then any procedure name, then
            ' the upper-cased type and Name joined by a space.
            If Me.WorkflowType = WorkflowType.Table Then
                Return Me.Table.FullName
            End If
            If Me.ProcedureName IsNot Nothing Then
                Return Me.ProcedureName
            End If
            Return {Me.WorkflowType.ToString.ToUpper, Name}.JoinSpace()
        End Get
    End Property
End Class 'Workflow
