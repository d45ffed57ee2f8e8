Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' The tab is about to close; Cancel keeps it open.
    ''' </summary>
    Public Class TabClosingEventArgs
        Inherits CancelEventArgs

        ''' <summary>
        ''' Which close asked for it: this tab only (Specific) or a group of tabs.
        ''' </summary>
        Public Property CloseMode As TabCloseMode
    End Class

    ''' <summary>
    ''' A tab of the code view (an editor of one file). Its DataContext is its
    ''' <see cref="TabViewModelBase"/>, whose title is the tab's header. Closing it asks its view
    ''' model first (PreviewClosing), then removes it from its tab control and frees the view model.
    ''' </summary>
    Public Class TabBase
        Inherits TabItem

        Public Event PreviewClosing(sender As TabBase, e As TabClosingEventArgs)

        ''' <summary>
        ''' The ribbon buttons of the tab's file type (execute, show SQL...), bound to its view model.
        ''' </summary>
        Public Property BotonesAcciones As TabCustomRibbonBase

        Public Sub New()
            SetBinding(HeaderProperty, New Binding(NameOf(TabViewModelBase.Titulo)))
        End Sub

        ''' <summary>
        ''' The tab has changes not yet saved.
        ''' </summary>
        Public Overridable Function EstaModificado() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The changes of the tab are to be saved (False for tabs whose content is not a file to keep).
        ''' </summary>
        Public Overridable Function DebeGuardarse() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Asks the tab (its view model may offer to save) whether it may close.
        ''' </summary>
        Public ReadOnly Property SePuedeCerrar As Boolean
            Get
                Dim e As New TabClosingEventArgs
                RaiseEvent PreviewClosing(Me, e)
                Return Not e.Cancel
            End Get
        End Property

        ''' <summary>
        ''' Closes the tab when it may close.
        ''' </summary>
        Public Sub Cerrar()
            If Not SePuedeCerrar Then Return
            ' The code view's tab control tells its listeners (TabRemoving) before the tab goes.
            Dim tabs = TryCast(Parent, DorsaVel.Controls.TabControlExtendido)
            If tabs IsNot Nothing Then
                If Not tabs.RemoveTabItem(Me) Then Return
            Else
                TryCast(Parent, ItemsControl)?.Items.Remove(Me)
            End If
            TryCast(DataContext, TabViewModelBase)?.ClearResources()
        End Sub

        Protected Overridable Sub OnIsSelectedChanged(oldValue As Boolean, newValue As Boolean)
        End Sub

        Protected Overrides Sub OnSelected(e As RoutedEventArgs)
            MyBase.OnSelected(e)
            OnIsSelectedChanged(False, True)
        End Sub

        Protected Overrides Sub OnUnselected(e As RoutedEventArgs)
            MyBase.OnUnselected(e)
            OnIsSelectedChanged(True, False)
        End Sub

    End Class

    ''' <summary>
    ''' The view model of a tab of the code view: its title and name, saving, and the clean-up when
    ''' the tab closes.
    ''' </summary>
    Public MustInherit Class TabViewModelBase
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The tab this view model drives.
        ''' </summary>
        Protected _TabBase As TabBase

        Public Sub New(view As TabBase)
            _TabBase = view
        End Sub

        Public Overridable ReadOnly Property Titulo As String
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property Nombre As String
            Get
                Return Titulo
            End Get
        End Property

        ''' <summary>
        ''' Saves the tab's content; False when it wasn't saved.
        ''' </summary>
        Public Overridable Function Guardar() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Called when the modified state changes.
        ''' </summary>
        Protected Overridable Sub OnModified()
        End Sub

        ''' <summary>
        ''' Frees what the view model holds when its tab closes.
        ''' </summary>
        Public Overridable Sub ClearResources()
        End Sub

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
