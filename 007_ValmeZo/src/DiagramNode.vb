' Builds a tree of tables reachable from a root table by following each table's joins to its
' parent tables, and can render the tree as text. The public constructor expands the tree one
' round at a time: every node whose Items is still Nothing is searched, and the children it
' produces form the next round, until a round produces none. A node whose table name already
' appeared earlier in creation order is kept as a leaf, which stops cyclic joins from expanding
' forever.
Imports Sydadex.Sql
Public Class DiagramNode
    Implements IContainer(Of DiagramNode)

    Public Property ParentNode As DiagramNode
    Public Property ParentJoin As IJoinModel
    Public Property Table As ITableModel
    Public Property Items As IEnumerable(Of DiagramNode) Implements IContainer(Of DiagramNode).Items

    ''' <summary>
    ''' Creation order, taken as the number of nodes reachable from the root when this node is
    ''' built. It decides which of several equivalent tables counts as the first.
    ''' </summary>
    Private ReadOnly AddedPosition As Integer

    Sub New(table As ITableModel, Optional initializable As IInitialize = Nothing)
        Me.New(Nothing, Nothing, table)

        If Not initializable Is Nothing Then
            initializable?.Initialize()
        End If

        'Search nodes for new nodes created, no need initialize
        Dim newNodes = New List(Of DiagramNode) From {Me}
        Do
            newNodes.ForEach(Sub(n) n.SearchNodes())
            ' Only nodes created in the last round still have Items as Nothing, because
            ' SearchNodes always assigns a list.
            newNodes = AllDiagramNodes().Where(Function(n) n.Items Is Nothing).ToList
        Loop Until newNodes.IsEmpty()
    End Sub

    Private Sub New(parentNode As DiagramNode, parentJoin As IJoinModel, newTable As ITableModel)
        Me.ParentNode = parentNode
        Me.ParentJoin = parentJoin
        Me.Table = newTable
        Me.AddedPosition = AllDiagramNodes.Count
    End Sub

    Private Sub SearchNodes()
        Dim newItems As New List(Of DiagramNode)
        ' The list is assigned before any children are added, so siblings count each other when
        ' computing AddedPosition, and so this node is never searched again.
        Me.Items = newItems
        'Search for items if it is not a duplicated item
        If Not Me.IsDuplicated Then
            ' Joins whose parent table cannot be resolved are skipped and produce no child.
            For Each j As IJoinModel In Table.Joins.EmptyIfNull
                Dim t = Table.GetParentTable(j)
                If Not t Is Nothing Then
                    newItems.Add(New DiagramNode(Me, j, t))
                End If
            Next
        End If
    End Sub

    Public ReadOnly Property IsRootNode As Boolean
        Get
            Return ParentNode Is Nothing
        End Get
    End Property

    Public ReadOnly Property RootNode As DiagramNode
        Get
            If ParentNode Is Nothing Then
                Return Me
            Else
                Return ParentNode.RootNode
            End If
        End Get
    End Property

    Public ReadOnly Property TableIdentifier As IIdentifier
        Get
            Return Table.Identifier
        End Get
    End Property

    Public ReadOnly Property IsJoinNullable As Boolean
        Get
            Return (ParentJoin?.IsNullable).ByDefaultFalse()
        End Get
    End Property

    Private Function AllDiagramNodes() As IEnumerable(Of DiagramNode)
        Return Me.RootNode.AllItems().OrderBy(Function(i) i.AddedPosition)
    End Function

    Public ReadOnly Property IsDuplicated As Boolean
        Get
            Dim firstNode = AllDiagramNodes.Where(Function(i) i.TableIdentifier.IsTableNameEquivalent(TableIdentifier)).FirstOrDefault
            ' The earliest-created node with an equivalent table name is the original, and every
            ' later one reports itself as duplicated.
            Return Me IsNot firstNode
        End Get
    End Property

    Public ReadOnly Property Level As Integer
        Get
            ' The root gives -1 + 1 = 0, its children 1, their children 2, and so on.
            Return (ParentNode?.Level).IfIsNull(-1) + 1
        End Get
    End Property

    Public ReadOnly Property TextDiagram As String
        Get
            Dim result = New System.Text.StringBuilder
            result.AppendLine(TableIdentifier.ToString)
            For Each n In Items.EmptyIfNull
                ' Each child's whole subtree text is passed through Tabulado before being appended
                ' under this table's line.
                result.AppendLine(n.TextDiagram.Tabulado)
            Next

            Return result.ToString
        End Get
    End Property
End Class
