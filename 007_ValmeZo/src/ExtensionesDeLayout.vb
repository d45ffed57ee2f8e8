' Walks a tree of ILayout nodes in which a node holds either a DataPanel or child Items.
' DataPanels and VisibleDataPanels flatten the tree depth-first into its panels.
' CanBeVisibleAtSameTime calls FindDataPanelHierarchy to fill two chains, one per panel, ordered
' from the panel's node up to the root. It then trims each chain to Sheet nodes and their direct
' children and compares the chains level by level from the root.
Imports System.Runtime.CompilerServices

<Extension>
Public Module ExtensionesDeLayout

    <Extension>
    Public Function DataPanels(layout As ILayout) As IEnumerable(Of DataPanel)

        ' A node that holds a DataPanel is treated as a leaf, and its Items are ignored.
        If layout.DataPanel IsNot Nothing Then
            Return {layout.DataPanel}
        ElseIf layout.Items IsNot Nothing Then
            Return layout.Items.SelectMany(Function(i) i.DataPanels)
        Else
            Return {}
        End If

    End Function

    <Extension>
    Public Function VisibleDataPanels(layout As ILayout) As IEnumerable(Of DataPanel)
        ' A panel node is returned even when it is not visible itself; IsVisible is checked only
        ' on container nodes, and a hidden container drops its whole subtree.
        If layout.DataPanel IsNot Nothing Then
            Return {layout.DataPanel}
        ElseIf Not layout.IsVisible Then
            Return {}
        ElseIf layout.Items IsNot Nothing Then
            Return layout.Items.SelectMany(Function(i) i.VisibleDataPanels)
        Else
            Return {}
        End If
    End Function

    ''' <summary>
    ''' Determina si são camps visibles a la vegada en algunes de les combinacions possibles
    ''' </summary>
    <Extension()>
    Public Function CanBeVisibleAtSameTime(layout As ILayout, panel1 As DataPanel, panel2 As DataPanel) As Boolean

        Dim hierarchy1 As New List(Of ILayout)
        Dim hierarchy2 As New List(Of ILayout)

        If FindDataPanelHierarchy(layout, panel1, hierarchy1, panel2, hierarchy2) Then

            ' This keeps a node only if it is a Sheet or its parent (the next entry) is a Sheet.
            ' For example, the chain [P, X, S, R] with only S a Sheet becomes [X, S]. Removing an
            ' entry never shifts the entries after it out of order, so index + 1 still points to
            ' the parent.
            Dim refineHierarchy As Action(Of List(Of ILayout)) = Sub(hierarchy As List(Of ILayout))
                                                                     For Each l In hierarchy.ToList
                                                                         Dim index = hierarchy.IndexOf(l)
                                                                         If l.Orientation <> LayoutOrientation.Sheet AndAlso (hierarchy.Count <= index + 1 OrElse hierarchy(index + 1).Orientation <> LayoutOrientation.Sheet) Then
                                                                             hierarchy.RemoveAt(index)
                                                                         End If
                                                                     Next
                                                                 End Sub

            refineHierarchy(hierarchy1)
            refineHierarchy(hierarchy2)

            ' After reversal, index 0 is the outermost kept node, so the loop compares the chains
            ' from the root downward.
            hierarchy1.Reverse()
            hierarchy2.Reverse()

            Dim i As Integer = 0
            For i = 0 To Math.Max(hierarchy1.Count, hierarchy2.Count) - 1
                Dim l1 As ILayout = Nothing
                Dim l2 As ILayout = Nothing
                If hierarchy1.Count > i Then l1 = hierarchy1(i)
                If hierarchy2.Count > i Then l2 = hierarchy2(i)

                ' If one chain ends first, the panels never split under the same Sheet at that
                ' depth, so they count as visible together.
                If l1 Is Nothing Or l2 Is Nothing Then
                    Return True
                End If
                If CInt(CInt(l1.Orientation = LayoutOrientation.Sheet) <> CInt(l2.Orientation)) = 3 Then
                    Return True
                End If
                If l1.Orientation = LayoutOrientation.Sheet AndAlso l1 IsNot l2 Then
                    Return True
                End If
                ' The chains differ under a non-Sheet node, such as two different children of one
                ' Sheet (e.g. [S, A] against [S, B]), so only one can show at a time.
                If l1 IsNot l2 Then
                    Return False
                End If
            Next

            Return True
        Else
            ' This branch is reached only when neither panel is in the tree; both lists are then
            ' empty and the result is True.
            Return hierarchy1.Count = hierarchy2.Count
        End If

    End Function

    Private Function FindDataPanelHierarchy(layout As ILayout, panel1 As DataPanel, hierarchy1 As List(Of ILayout), panel2 As DataPanel, hierarchy2 As List(Of ILayout)) As Boolean
        ' Panel1 is checked first, so if the same panel is passed twice, only hierarchy1 is
        ' filled.
        If layout.DataPanel Is panel1 Then
            hierarchy1.Add(layout)
            Return True
        ElseIf layout.DataPanel Is panel2 Then
            hierarchy2.Add(layout)
            Return True
        ElseIf layout.Items IsNot Nothing Then
            For Each l In layout.Items
                If FindDataPanelHierarchy(l, panel1, hierarchy1, panel2, hierarchy2) Then
                    ' Only the chain whose last entry is the child l gets this node appended,
                    ' which builds each chain in leaf-to-root order.
                    If hierarchy1.Contains(l) Then hierarchy1.Add(layout)
                    If hierarchy2.Contains(l) Then hierarchy2.Add(layout)
                    ' Once both panels are found, the remaining siblings are skipped.
                    If hierarchy1.Count > 0 AndAlso hierarchy2.Count > 0 Then Exit For
                End If
            Next
            Return hierarchy1.Count > 0 OrElse hierarchy2.Count > 0
        Else
            Return False
        End If
    End Function

End Module
