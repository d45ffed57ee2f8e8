' Attached to a DockPane, this behavior watches the pane's BorderBrush and
' FloatingActiveBorderBrush properties and, on each change, calls the pane's non-public
' UpdateActualBorderBrush method by reflection. The subscriptions added on attach are removed on
' detach.
Imports System.Windows.Controls
Imports DevExpress.Mvvm.UI.Interactivity
Imports DevExpress.Xpf.Docking.VisualElements

Namespace BellaLin.View
Public Class FixForSelectedPanelBorder
    Inherits Behavior(Of DockPane)

    ''' <summary>
    ''' Looked up once for the type and shared by all instances.
    ''' </summary>
    Private Shared updateActualBorderBrush As System.Reflection.MethodInfo = GetType(DockPane).GetMethod("UpdateActualBorderBrush", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
    Private Sub OnBorderBrushChanged(ByVal sender As System.Object, ByVal e As EventArgs)
        ' Skips the call when the pane is not a psvContentControlBase or has no LayoutItem.
        If (TryCast(AssociatedObject, psvContentControlBase)?.LayoutItem) IsNot Nothing Then
            ' If the layout item is not a LayoutPanel, Nothing is passed as the single argument.
            updateActualBorderBrush.Invoke(AssociatedObject, {TryCast(TryCast(AssociatedObject, psvContentControlBase).LayoutItem, DevExpress.Xpf.Docking.LayoutPanel)})
        End If
    End Sub
    Protected Overrides Sub OnAttached()
        MyBase.OnAttached()
        System.ComponentModel.DependencyPropertyDescriptor.FromProperty(Control.BorderBrushProperty, GetType(DockPane)).AddValueChanged(AssociatedObject, AddressOf OnBorderBrushChanged)
        System.ComponentModel.DependencyPropertyDescriptor.FromProperty(DockPane.FloatingActiveBorderBrushProperty, GetType(DockPane)).AddValueChanged(AssociatedObject, AddressOf OnBorderBrushChanged)
    End Sub

    Protected Overrides Sub OnDetaching()
        ' Removal matches because delegates to the same method on the same instance compare equal.
        System.ComponentModel.DependencyPropertyDescriptor.FromProperty(Control.BorderBrushProperty, GetType(DockPane)).RemoveValueChanged(AssociatedObject, AddressOf OnBorderBrushChanged)
        System.ComponentModel.DependencyPropertyDescriptor.FromProperty(DockPane.FloatingActiveBorderBrushProperty, GetType(DockPane)).RemoveValueChanged(AssociatedObject, AddressOf OnBorderBrushChanged)
        MyBase.OnDetaching()
    End Sub
End Class
End Namespace
