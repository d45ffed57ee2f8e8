Imports System.Runtime.CompilerServices
Imports System.Windows
Imports ValmeZo
Imports DorsaVel

Namespace BellaLin

    ''' <summary>
    ''' Drops on a report's filters (the ribbon filters area, a panel, a double click in the catalog): a
    ''' filtered object, a business item or a predicate becomes a predicate of the MultiPredicate.
    ''' </summary>
    Public Module ExtensionesDeMultiPredicate

        ''' <summary>
        ''' The object the drag carries: the one DragDropHelper drags, else the first item of the data
        ''' that can become a predicate. Nothing when there is none.
        ''' </summary>
        Private Function DroppedObject(e As DragEventArgs) As Object
            If e Is Nothing Then Return Nothing
            If IsPredicateSource(DragDropHelper.DraggingObject) Then Return DragDropHelper.DraggingObject
            For Each f In e.Data.GetFormats
                Dim o = e.Data.GetData(f)
                If IsPredicateSource(o) Then Return o
            Next
            Return Nothing
        End Function

        Private Function IsPredicateSource(o As Object) As Boolean
            Return TypeOf o Is ObjetoFiltrado OrElse TypeOf o Is ICommonBusinessItem OrElse TypeOf o Is PredicateBase
        End Function

        ''' <summary>
        ''' The drag carries something that can become a predicate.
        ''' </summary>
        <Extension>
        Public Function AllowDrop(mp As MultiPredicateBase, e As DragEventArgs) As Boolean
            Return DroppedObject(e) IsNot Nothing
        End Function

        ''' <summary>
        ''' Adds the item (or, when it is Nothing, the object the drag carries) as a predicate. Dropped in
        ''' a sheet, the new predicates filter that sheet only, as FilterColumnInSheet does.
        ''' </summary>
        <Extension>
        Public Sub DropItem(mp As MultiPredicateBase, item As Object, e As DragEventArgs, sheet As ISheet)
            Dim o = If(item, DroppedObject(e))
            Dim before = mp.Predicados.ToList
            If TypeOf o Is ObjetoFiltrado Then
                mp.Predicados.AddPredicate(DirectCast(o, ObjetoFiltrado))
            ElseIf TypeOf o Is ICommonBusinessItem Then
                mp.Predicados.AddPredicate(DirectCast(o, ICommonBusinessItem))
            ElseIf TypeOf o Is PredicateBase Then
                mp.Predicados.AddPredicate(DirectCast(o, PredicateBase))
            Else
                Return
            End If
            If sheet IsNot Nothing Then
                For Each p In mp.Predicados.Except(before).ToList
                    p.SheetsFiltered = {CStr(sheet.Guid)}
                Next
            End If
            If e IsNot Nothing Then e.Handled = True
        End Sub

    End Module

End Namespace
