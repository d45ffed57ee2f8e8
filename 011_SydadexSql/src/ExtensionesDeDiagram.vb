''' <summary>
''' Extension functions over a tree of IDiagram nodes, where each node holds a Table, an optional
''' Join and child diagrams in Paths. Depth, TextDiagram, IsEquivalent, AllTables, AllJoins and
''' AllDiagrams recurse down through Paths. AllParentTables instead climbs upward through Parent,
''' which it reaches by casting each node to the concrete Diagram. ContainsAllTables and TablesCount
''' are built on the lazy, pre-order sequence from AllTables.
''' </summary>
Friend Module ExtensionesDeDiagram

    ''' <summary>
    ''' A node with no Paths has depth 0; otherwise it is one more than its deepest child. For
    ''' example, root → child → grandchild gives 0, then 1, then 2.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Depth(ByVal diagram As IDiagram) As Integer
        If diagram.Paths.Count = 0 Then Return 0
        Return diagram.Paths.Select(Function(p) New With {
                   .p = p,
                   .profundidad = Depth(p)}
            ).Max(Function(a) a.profundidad) + 1
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function TextDiagram(ByVal diagram As IDiagram) As String
        Dim sb As New System.Text.StringBuilder
        ' Nodes whose Join is Nothing print only their alias; all other nodes are prefixed with
        ' the Description text of their join type.
        If diagram.Join IsNot Nothing Then sb.Append(ExtensionesDeEnum.DescriptionAttribute(diagram.Join.JoinType) & " ")
        ' The alias is always bracketed by SQL Server rules, whatever dialect the tree is later
        ' used with.
        sb.AppendLine(diagram.Table.TableAlias.EncorchetaAliasSiToca(SqlDialect.SQLServer))
        For Each p As IDiagram In diagram.Paths
            ' Each child subtree is rendered recursively and passed through Tabulado before it is
            ' appended, so every level of nesting is processed once more.
            sb.AppendLine(TextDiagram(p).Tabulado)
        Next
        Return sb.ToString
    End Function

    'Verifica que esten todas las tablas
    <System.Runtime.CompilerServices.Extension()>
    Public Function ContainsAllTables(ByVal diagram As IDiagram, ByVal tables As IEnumerable(Of ITable)) As Boolean
        Return AllTables(diagram).ContainsAll(tables)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function TablesCount(ByVal diagram As IDiagram) As Integer
        ' AllTables does not remove duplicates, so a table that appears in two nodes is counted
        ' twice.
        Return AllTables(diagram).Count
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsEquivalent(ByVal diagram1 As IDiagram, ByVal diagram2 As IDiagram) As Boolean
        ' Returns False if either side is Nothing, including when both are.
        If diagram1 Is Nothing Or diagram2 Is Nothing Then Return False
        ' Table and Join are compared by reference, not by value, and the number of children must
        ' match.
        If diagram1.Table IsNot diagram2.Table OrElse diagram1.Join IsNot diagram2.Join OrElse diagram1.Paths.Count <> diagram2.Paths.Count Then Return False
        For Each d As IDiagram In diagram1.Paths
            ' Children are paired by position, so the same subtrees in a different order are not
            ' equivalent.
            Dim d2 = diagram2.Paths.ElementAt(diagram1.Paths.IndexOf(d))
            If d.IsEquivalent(d2) = False Then Return False
        Next
        Return True
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function AllTables(ByVal diagram As IDiagram) As IEnumerable(Of ITable)
        ' Pre-order: the node's own table comes first, then each child subtree in Paths order.
        Yield diagram.Table
        For Each d In diagram.Paths
            For Each i In d.AllTables
                Yield i
            Next
        Next
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function AllParentTables(ByVal diagram As IDiagram) As IEnumerable(Of ITable)
        Dim current = diagram
        While current IsNot Nothing
            Yield current.Table
            ' Walks from this node up to the root and stops once Parent is Nothing. Every node
            ' must be a Diagram for the cast to succeed.
            current = ExtensionesDeObject_Sql.Cast(Of Diagram)(current).Parent
        End While
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function AllJoins(ByVal diagram As IDiagram) As IEnumerable(Of IJoin)
        ' A node whose Join is Nothing contributes nothing of its own, but its children are still
        ' visited.
        If diagram.Join IsNot Nothing Then Yield diagram.Join
        For Each q In diagram.Paths
            For Each j In q.AllJoins
                Yield j
            Next
        Next
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function AllDiagrams(ByVal diagram As IDiagram) As IEnumerable(Of IDiagram)
        ' Pre-order: the node itself is yielded before its descendants.
        Yield diagram
        For Each q In diagram.Paths
            For Each d In q.AllDiagrams
                Yield d
            Next
        Next
    End Function

End Module
