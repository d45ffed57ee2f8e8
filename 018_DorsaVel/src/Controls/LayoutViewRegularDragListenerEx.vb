' Extends the DevExpress layout drag listener so that ending a drag, by cancel or by completion,
' notifies the owning DockLayoutManagerEx that the dock operation has finished.
Imports DevExpress.Xpf.Docking.Platform
Imports DevExpress.Xpf.Layout.Core
Imports DevExpress.Xpf.Layout.Core.Platform
Imports System.Windows

Namespace Controls
Public Class LayoutViewRegularDragListenerEx
    Inherits LayoutViewRegularDragListener
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub OnCancel()
        MyBase.OnCancel()
        ' Runs after base handling; the cast requires the view's container to be a
        ' DockLayoutManagerEx, otherwise it throws.
        CType(CObj(View.Container), DockLayoutManagerEx).OnDockOperationFinished()
    End Sub
    Public Overrides Sub OnComplete()
        MyBase.OnComplete()
        CType(CObj(View.Container), DockLayoutManagerEx).OnDockOperationFinished()
    End Sub
End Class
End Namespace
