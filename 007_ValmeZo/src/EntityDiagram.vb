' Builds a tree of the tables reachable from one starting table by following their joins, and
' renders it as an indented text diagram. The public constructor makes the root and calls
' BuildTree. BuildTree expands, pass by pass, every node whose Items is still Nothing. Each
' SearchNodes call adds children for the tables its joins point to, and for tables joined
' one-to-one back to it. A table already seen earlier in the tree, or reached one-to-one, stays a
' leaf, which ends the expansion on cyclic joins.
Imports Sydadex.Sql

#Disable Warning BC42301 ' Las etiquetas XML han de ser documentos XML correctos.

Public Class EntityDiagram
    Implements IContainer(Of EntityDiagram)

    Public Property ParentNode As EntityDiagram
    Public Property ParentJoin As IJoinModel
    Public Property Table As ITableModel
    Public Property Items As IEnumerable(Of EntityDiagram) Implements IContainer(Of EntityDiagram).Items

    Private ReadOnly AddedPosition As Integer                                       'Alias, para diferenciar cad apropiamento de la misma tabla dentro del mismo árbol
    Public ReadOnly Property Model As IDataModel

    Public Sub New(table As ITableModel, model As IDataModel)
        Me.New(Nothing, Nothing, table)
        Me._Model = model
        Me.BuildTree()
    End Sub

    Private Sub New(parentNode As EntityDiagram, parentJoin As IJoinModel, newTable As ITableModel)

        Me.ParentNode = parentNode
        Me.ParentJoin = parentJoin
        Me._Model = parentNode?.Model
        Me.Table = newTable
        ' Taken before this node joins its parent's list, so positions grow in creation order;
        ' IsDuplicated depends on that order to pick the first occurrence of a table.
        Me.AddedPosition = AllDiagramNodes.Count
    End Sub

    Public Sub RefreshDiagram()

        ' SearchNodes replaces the root's Items with a new list, so the whole tree below the root
        ' is recreated rather than extended.
        With Me.RootNode
            .BuildTree()
        End With
    End Sub

    Private Sub BuildTree()

        Dim candidates As List(Of EntityDiagram) = New List(Of EntityDiagram) From {Me}
        Do

            candidates.ForEach(Sub(n) n.SearchNodes())

            ' SearchNodes always assigns Items, so a node is expanded once; each pass picks only
            ' the nodes created by the previous pass, and the loop ends when a pass creates none.
            candidates = AllDiagramNodes.
                        Where(Function(n) n.Items Is Nothing).
                        ToList
        Loop Until candidates.IsEmpty
    End Sub

    Private Sub SearchNodes()

        Dim inserted As New List(Of EntityDiagram)
        ' Assigned before the checks so that leaf nodes also get a non-Nothing Items, which keeps
        ' BuildTree from selecting them again.
        Me.Items = inserted

        ' Duplicated tables and one-to-one children are left unexpanded; without this, tables
        ' joined in a cycle would keep adding nodes.
        If Not Me.IsDuplicated And Not Me.IsOneToOneRelation Then
            Dim allTables = Me.RootNode.Model?.Tables.ToList.EmptyIfNull

            For Each fk In Me.Table.Joins.EmptyIfNull
                ' Only the first table whose identifier matches the join's ParentName becomes the
                ' child; a join matching no table of the model adds nothing.
                Dim child = allTables.FirstOrDefault(Function(t) Me.JoinPointToTable(fk, t))

                If child IsNot Nothing Then
                    inserted.Add(New EntityDiagram(Me, fk, child))
                End If
            Next

            For Each n In Me.GetTablesWithOneOneRelations(allTables)
                inserted.Add(n)
            Next
        End If
    End Sub

    Public Property IsOneToOneRelation As Boolean

    Private Function JoinPointToTable(fk As IJoinModel, candidateTable As ITableModel) As Boolean

        Return candidateTable.Identifier.IsTableNameEquivalent(fk.ParentName)
    End Function

    Private Iterator Function GetTablesWithOneOneRelations(allTables As IEnumerable(Of ITableModel)) As IEnumerable(Of EntityDiagram)

        For Each t In allTables
            For Each fk In t.Joins.EmptyIfNull.OfType(Of ForeignKeyInfo)
                ' Keeps only foreign keys of t that point to this node's table and whose columns
                ' ContainsTheSame matches against t's primary keys, which is what marks the
                ' relation as one-to-one.
                If Not Me.JoinPointToTable(fk, Me.Table) OrElse Not Sydadex.Sql.ExtensionesDeEnumerable.ContainsTheSame(Of String)(fk.ColumnNames, t.PrimaryKeys) Then
                    Continue For
                End If

                Yield New EntityDiagram(Me, fk, t) With {.IsOneToOneRelation = True}
            Next
        Next
    End Function

    Public ReadOnly Property IsRootNode As Boolean
        Get
            Return Me.ParentNode Is Nothing
        End Get
    End Property

    Public ReadOnly Property RootNode As EntityDiagram
        Get
            Return If(Me.ParentNode Is Nothing, Me, Me.ParentNode.RootNode)
        End Get
    End Property

    Public ReadOnly Property TableIdentifier As IIdentifier
        Get
            ' With a BulkAction model, the identifier of a TableModel comes from the BulkAction
            ' rather than from the table itself.
            Return If(TypeOf Model Is BulkAction AndAlso TypeOf Table Is TableModel,
                  Model.Cast(Of BulkAction).GetIdentifier(Table),
                  Table.Identifier)
        End Get
    End Property

    Public ReadOnly Property IsJoinNullable As Boolean
        Get
            ' False at the root, which has no ParentJoin.
            Return (Me.ParentJoin?.IsNullable).ByDefaultFalse
        End Get
    End Property

    Private Function AllDiagramNodes() As IEnumerable(Of EntityDiagram)

        Return Me.RootNode.AllItems.OrderBy(Function(i) i.AddedPosition)
    End Function

    Public ReadOnly Property IsDuplicated As Boolean
        Get
            ' Takes the earliest-created node with an equivalent table name. For example, if a
            ' table appears at positions 2 and 5, the node at position 5 reports itself duplicated
            ' and is not expanded.
            Dim lastDuplicated = Me.AllDiagramNodes.
                        Where(Function(i) i.TableIdentifier.IsTableNameEquivalent(Me.TableIdentifier)).
                        FirstOrDefault

            Return Not Me Is lastDuplicated
        End Get
    End Property

    Public ReadOnly Property Level As Integer
        Get
            Return Me.ParentNode?.Level.IfIsNull(-1) + 1
        End Get
    End Property

    Public ReadOnly Property TextDiagram As String
        Get
            Dim txt As New Text.StringBuilder
            txt.AppendLine(Me.TableIdentifier.ToString)

            ' Recurses through the subtree, passing each child's complete text through Tabulado
            ' before appending it under this node's identifier.
            For Each n In Me.Items.EmptyIfNull
                txt.AppendLine(n.TextDiagram.Tabulado)
            Next

            Return txt.ToString
        End Get
    End Property
End Class
#Enable Warning BC42301 ' Las etiquetas XML han de ser documentos XML correctos.
