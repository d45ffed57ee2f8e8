' Extension methods over collections of AccessiblePath nodes, each with a Path segment and child
' Items, treat them as a tree to search and flatten. FindPath walks the tree one slash-separated
' segment at a time, and ContainsPath builds on it. AllItems flattens every root through its own
' AllItems, and AllFiles and AllDirectories split that flat sequence by IsFile.
Imports Sydadex.Sql

<Serializable> _
Partial Public Class AccessiblePath
End Class


    Public Module ExtensionesDeAccessiblePath

        <Runtime.CompilerServices.Extension> _
        Public Function ContainsPath(accessiblePaths As IEnumerable(Of AccessiblePath), path As String) As Boolean
            If path.IsNullOrEmpty Then
                ' An empty or null path counts as the root, so any non-null collection contains
                ' it.
                Return accessiblePaths IsNot Nothing
            Else
                Return accessiblePaths.FindPath(path) IsNot Nothing
            End If
        End Function

        <Runtime.CompilerServices.Extension> _
        Public Function FindPath(accessiblePaths As IEnumerable(Of AccessiblePath), path As String) As AccessiblePath
            Dim partesPath = path.TrimStartingSlash.TrimFinalSlash.Split("/")
            ' The roots are wrapped in a throwaway node so the loop can treat the top level like
            ' any node's Items. Example: "/docs/a.txt" gives the segments docs and a.txt. The
            ' first root whose Path is docs is taken, then its first child whose Path is a.txt,
            ' otherwise Nothing.
            Dim t = New AccessiblePath With {.Items = accessiblePaths}
            For Each part In partesPath
                t = t.Items.EmptyIfNull.FirstOrDefault(Function(p) p.Path = part)
                If t Is Nothing Then
                    Exit For
                End If
            Next
            Return t
        End Function

        <Runtime.CompilerServices.Extension> _
        Public Function AllFiles(accessiblePaths As IEnumerable(Of AccessiblePath)) As IEnumerable(Of AccessiblePath)
            Return accessiblePaths.AllItems.Where(Function(path) path.IsFile)
        End Function

        <Runtime.CompilerServices.Extension> _
        Public Function AllDirectories(accessiblePaths As IEnumerable(Of AccessiblePath)) As IEnumerable(Of AccessiblePath)
            Return accessiblePaths.AllItems.Where(Function(path) Not path.IsFile)
        End Function

        <Runtime.CompilerServices.Extension> _
        Public Function AllItems(accessiblePaths As IEnumerable(Of AccessiblePath)) As IEnumerable(Of AccessiblePath)
            Return accessiblePaths.SelectMany(Function(p As AccessiblePath) p.AllItems)
        End Function

        <Runtime.CompilerServices.Extension> _
        Public Function AsList(accessiblePath As AccessiblePath) As IEnumerable(Of AccessiblePath)
            ' Yields a one-element sequence only for a node that has at least one child item, and
            ' an empty sequence otherwise.
            If accessiblePath IsNot Nothing AndAlso accessiblePath.Items.Count > 0 Then
                Return {accessiblePath}
            Else
                Return {}
            End If
        End Function

        Public Function SubInstrucciones(i As IStatement) As IEnumerable(Of IStatement)
            Return i.Items
        End Function

    End Module
