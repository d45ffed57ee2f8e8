Imports System.Windows.Input
Imports DevExpress.Xpf.Core

Namespace Controls

    ''' <summary>
    ''' A tab control whose tabs are closed through <see cref="RemoveTabItem"/>: TabRemoving can cancel
    ''' it, TabRemoved follows. SelectionChanged gives the newly selected tab.
    ''' </summary>
    Public Class TabControlExtendido
        Inherits TabControl

        Public Shadows Event SelectionChanged As EventHandler(Of TabControlSelectionChangedEventArgs)
        Public Event TabRemoving As EventHandler(Of TabControlTabRemovingEventArgs)
        Public Event TabRemoved As EventHandler(Of TabControlTabRemovedEventArgs)

        Protected Overrides Sub OnSelectionChanged(e As SelectionChangedEventArgs)
            MyBase.OnSelectionChanged(e)
            ' Selection changes of controls inside the tabs bubble up here too: only the tab control's own count.
            If e.OriginalSource Is Me Then RaiseEvent SelectionChanged(Me, New TabControlSelectionChangedEventArgs With {.NewSelectedItem = SelectedItem})
        End Sub

        ''' <summary>
        ''' Removes the tab unless a TabRemoving handler cancels; True when it was removed.
        ''' </summary>
        Public Function RemoveTabItem(item As Object) As Boolean
            Dim removing As New TabControlTabRemovingEventArgs With {.Item = item}
            RaiseEvent TabRemoving(Me, removing)
            If removing.Cancel Then Return False
            Items.Remove(item)
            RaiseEvent TabRemoved(Me, New TabControlTabRemovedEventArgs With {.Item = item})
            Return True
        End Function

    End Class

    ''' <summary>
    ''' A tab control whose tabs wrap onto several rows and can be reordered by dragging a tab onto
    ''' another; TabItemMovidoEvent tells that the order changed.
    ''' </summary>
    Public Class TabControlMultiline
        Inherits TabControlExtendido

        Public Event TabItemMovidoEvent As EventHandler

        Private DraggedTab As TabItem

        Public Sub New()
            AllowDrop = True
        End Sub

        Protected Overrides Sub OnPreviewMouseMove(e As MouseEventArgs)
            MyBase.OnPreviewMouseMove(e)
            If e.LeftButton <> MouseButtonState.Pressed OrElse DraggedTab IsNot Nothing Then Return
            Dim tab = TryCast(ItemsControl.ContainerFromElement(Me, TryCast(e.OriginalSource, DependencyObject)), TabItem)
            If tab Is Nothing OrElse Not tab.IsMouseCaptureWithin Then Return
            DraggedTab = tab
            Try
                DragDrop.DoDragDrop(tab, tab, DragDropEffects.Move)
            Finally
                DraggedTab = Nothing
            End Try
        End Sub

        Protected Overrides Sub OnDrop(e As DragEventArgs)
            MyBase.OnDrop(e)
            Dim source = TryCast(e.Data.GetData(GetType(TabItem)), TabItem)
            If source Is Nothing Then source = DraggedTab
            Dim target = TryCast(ItemsControl.ContainerFromElement(Me, TryCast(e.OriginalSource, DependencyObject)), TabItem)
            If source Is Nothing OrElse target Is Nothing OrElse source Is target OrElse Not Items.Contains(source) Then Return
            MoverTab(source, Items.IndexOf(target))
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Moves the tab to the position and keeps it selected.
        ''' </summary>
        Public Sub MoverTab(tab As Object, index As Integer)
            Items.Remove(tab)
            Items.Insert(Math.Min(index, Items.Count), tab)
            SelectedItem = tab
            RaiseEvent TabItemMovidoEvent(Me, EventArgs.Empty)
        End Sub

    End Class

    ''' <summary>
    ''' A tab of DorsaVel's tab controls (a sheet of a report, a file...).
    ''' </summary>
    Public Class SydadexTabItem
        Inherits TabItem
    End Class

End Namespace
