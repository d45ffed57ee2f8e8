' Represents reports as nodes in a dashboard tree. The base class holds the dashboard and window
' content, and offers a delete command that is disabled while the dashboard is read-only. It also
' starts node drag-and-drop only for mouse moves aimed at the node itself. Delete refuses to
' remove the dashboard's only report; otherwise it asks the subclass for a confirmation prompt and
' detaches the item from its parent. The second abstract class wraps one report item and is
' captioned with its name.
Imports BellaLin.Models
Imports DorsaVel
Imports ValmeZo
Imports System.Windows

Namespace BellaLin.View

Public MustInherit Class NodeBaseForReports

    Inherits Nodo
    Protected Dashboard As Dashboard
    Protected WindowContent As WindowContent

    ''' <summary>
    ''' The argument is True when the deletion would take away the report currently selected in the
    ''' window content.
    ''' </summary>
    Public MustOverride Function DeletePrompt(isGoingDeleteSelectedReport As Boolean) As String

    Public Sub New(dashboard As Dashboard, wc As WindowContent)
        Me.WindowContent = wc
        Me.Dashboard = dashboard
    End Sub

    Public ReadOnly Property DeleteCommand As New Comando(ValmeZo.Language.Literals.Delete, Sub() Delete(CType(Me, INodeReorganizable(Of IReportBase))), Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard)) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}

    ''' <summary>
    ''' The node passed in must derive from NodeBaseForReports, or DirectCast throws.
    ''' </summary>
    Public Shared Sub Delete(nodeReport As INodeReorganizable(Of IReportBase))
        Dim node = DirectCast(nodeReport, NodeBaseForReports)
        ' Checks the node itself plus every NodeReport below it, so deleting a group that contains
        ' the selected report also sets the flag.
        Dim removingALastReportOfReports As Boolean = {node}.Concat(node.TodosLosSubNodos(Of NodeReport)(True)).OfType(Of NodeReport).Any(Function(n) n.Item Is node.WindowContent.SelectedReportViewModel?.Report)
        ' With exactly one report left, deleting a report node or any group holding a report would
        ' leave the dashboard empty. In that case a message is shown and nothing is removed; a
        ' group holding no report can still be deleted.
        If node.Dashboard.ActualReports.Count = 1 Then
            If TypeOf node Is NodeReport OrElse node.TodosLosSubNodos(Of NodeReport)(True).FirstOrDefault IsNot Nothing Then
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.CannotDeleteParameterBecauseItShouldBeAtLeastOneReportOnTheDocument, node.Texto))
                Exit Sub
            End If
        End If
        If UserInteraction.Question(node.DeletePrompt(removingALastReportOfReports)) Then
            nodeReport.RemoveFromParent(Of IReportBase)()
        End If
    End Sub

    Protected Overrides Sub OnPreviewMouseMove(e As Input.MouseEventArgs)
        ' Preview events tunnel through ancestor nodes, so this check keeps a move aimed at a
        ' descendant from dragging this node as well.
        If e.Source Is Me Then
            MyBase.PerformNodeDragDrop(e)
        End If
    End Sub

    Protected Overrides Function CanDoDragDrop() As Boolean
        Return MyBase.Dropable AndAlso Not GlobalViewModel.Singleton.IsReadOnly(Dashboard)
    End Function
End Class

Public MustInherit Class NodeReportBase


    Inherits NodeBaseForReports
    Implements INodeReorganizable(Of IReportBase)

    Private _ReportBase As IReportBase

    Public ReadOnly Property Item As IReportBase Implements INodeReorganizable(Of IReportBase).Item
        Get
            Return _ReportBase
        End Get
    End Property

    Public Sub New(base As IReportBase, dashboard As Dashboard, wc As WindowContent)
        MyBase.New(dashboard, wc)
        Me.Dashboard = dashboard
        Me.WindowContent = wc
        _ReportBase = base
        ' Enables the Dropable check in CanDoDragDrop, so report nodes can be dragged unless the
        ' dashboard is read-only.
        MyBase.Dropable = True
        ' The caption is copied from the report name once, at construction.
        Me.Texto = base.Name
    End Sub

End Class

End Namespace
