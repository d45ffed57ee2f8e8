' Hosts a single ImagenConTexto inside a Border and keeps a count of how many predicates of the
' bound MultiPredicate apply to the current sheet. Changes to MultiPredicate or CurrentSheet,
' visibility changes, and the MultiPredicate's RequestUpdateEvent all lead to
' CalculateVisiblePredicates, which posts the recount to the dispatcher. The same MultiPredicate
' supplies the context menu built on mouse up and decides whether dragged data is accepted,
' highlighted and dropped.
#Region "Usings"
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading

Imports ValmeZo
Imports Sydadex.Sql

Imports DorsaVel
Imports DorsaVel.Behaviors
Imports DorsaVel.Controls

Imports DevExpress.Xpf.Bars

#End Region ' Usings

Namespace BellaLin.View

    Public Class RibbonFiltersArea
        Inherits Border

#Region "Propiedades estáticas"

        ''' <summary>
        ''' VB runs the shared field initializers below before this body, so DefaultBackgroundColor
        ''' already holds a brush here. ImagenConTextoStyle must be filled here because every
        ''' instance constructor reads it.
        ''' </summary>
        Shared Sub New()
            BackgroundProperty.OverrideMetadata(GetType(RibbonFiltersArea), New FrameworkPropertyMetadata(DefaultBackgroundColor))

            Dim rd As New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/BellaLin;component/View/Controles/RibbonFiltersAreaResources.xaml", UriKind.Absolute)}
            Dim rm = rd(GetType(RibbonFiltersArea))
            StyleProperty.OverrideMetadata(GetType(RibbonFiltersArea), New FrameworkPropertyMetadata(rm))
            ImagenConTextoStyle = CType(rd(GetType(ImagenConTexto)), Style)
        End Sub

        Private Shared ReadOnly DefaultBackgroundColor As Brush = Brushes.Transparent
        Private Shared ReadOnly DragOverBackgroundColor As Brush = Brushes.Khaki
        Private Shared ReadOnly ImagenConTextoStyle As Style

#End Region ' Propiedades estáticas

#Region "Propiedades de Dependencia"

        Public Shared ReadOnly MultiPredicateProperty As DependencyProperty =
            DependencyProperty.Register("MultiPredicate", GetType(MultiPredicate), GetType(RibbonFiltersArea),
                                        New FrameworkPropertyMetadata(AddressOf OnMultipredicateChanged))

        Public Property MultiPredicate As MultiPredicate
            Get
                Return CType(GetValue(MultiPredicateProperty), MultiPredicate)
            End Get
            Set(value As MultiPredicate)
                SetValue(MultiPredicateProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Moves the RequestUpdateEvent subscription from the old MultiPredicate to the new one, so
        ''' only the current instance can trigger recounts. Then recounts straight away, because the
        ''' new set of predicates may differ.
        ''' </summary>
        Private Shared Sub OnMultipredicateChanged(rfa As RibbonFiltersArea, e As DependencyPropertyChangedEventArgs)
            If Not e.OldValue Is Nothing Then
                RemoveHandler CType(e.OldValue, MultiPredicate).RequestUpdateEvent, AddressOf rfa.OnMultipredicateSolicitudActualizar
            End If
            If Not e.NewValue Is Nothing Then
                AddHandler rfa.MultiPredicate.RequestUpdateEvent, AddressOf rfa.OnMultipredicateSolicitudActualizar
            End If
            rfa.CalculateVisiblePredicates()
        End Sub

        Public Shared ReadOnly CurrentSheetProperty As DependencyProperty =
            DependencyProperty.Register("CurrentSheet", GetType(ISheet), GetType(RibbonFiltersArea), New FrameworkPropertyMetadata(AddressOf OnCurrentSheetChanged))

        Public Property CurrentSheet As ISheet
            Get
                Return CType(GetValue(CurrentSheetProperty), ISheet)
            End Get
            Set(value As ISheet)
                SetValue(CurrentSheetProperty, value)
            End Set
        End Property

        Private Shared Sub OnCurrentSheetChanged(ByVal rfa As RibbonFiltersArea, ByVal e As DependencyPropertyChangedEventArgs)
            rfa.CalculateVisiblePredicates()
        End Sub

        Private Shared ReadOnly IsReadOnlyProperty As DependencyProperty =
           DependencyProperty.Register("IsReadOnly", GetType(Boolean), GetType(RibbonFiltersArea))

        Public Property IsReadOnly As Boolean
            Get
                Return CBool(GetValue(IsReadOnlyProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsReadOnlyProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The count is written only through SetValue inside this class. Outside code can only read
        ''' it, or receive it through a OneWayToSource binding.
        ''' </summary>
        Private Shared ReadOnly VisiblePredicatesCountProperty As DependencyProperty =
           DependencyProperty.Register("VisiblePredicatesCount", GetType(Integer), GetType(RibbonFiltersArea), New FrameworkPropertyMetadata())

        Public Property VisiblePredicatesCount As Integer
            Get
                Return CInt(GetValue(VisiblePredicatesCountProperty))
            End Get
            Set(ByVal value As Integer)
                ' Assigning through the CLR property always throws, which keeps the count
                ' read-only to callers.
                Throw New SydadexException(String.Format(ValmeZo.Language.Literals.ThePropertyParameterIsReadOnlyAndItsValueCannotBeSetExternally, "VisiblePredicatesCount"))
            End Set
        End Property

#End Region ' Propiedades de Dependencia

#Region "Campos privados"

        ''' <summary>
        ''' The only child of the Border, created once per instance and never replaced.
        ''' </summary>
        Private ReadOnly ContentElement As ImagenConTexto

#End Region ' Campos privados

#Region "Constructor"

        Public Sub New()
            ContentElement = New ImagenConTexto With {
                .Style = ImagenConTextoStyle
            }
            Child = ContentElement
        End Sub

#End Region ' Constructor

#Region "Métodos sobrecargables"

        ''' <summary>
        ''' Rejects any binding on VisiblePredicatesCount that is not OneWayToSource. For example, a
        ''' OneWay binding throws here, while a OneWayToSource binding can push the count out to a
        ''' view model.
        ''' </summary>
        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            Dim be = GetBindingExpression(VisiblePredicatesCountProperty)
            If Not be Is Nothing AndAlso be.ParentBinding?.Mode <> BindingMode.OneWayToSource Then _
                Throw New SydadexException(String.Format(ValmeZo.Language.Literals.ThePropertyParameterIsReadOnlyAndCannotBeSetByBinding, "VisiblePredicatesCount"))
        End Sub

        ''' <summary>
        ''' The context menu is replaced on every mouse-up, before the menu opens, so it reflects
        ''' the current MultiPredicate and sheet. When read-only, the menu is cleared so none is
        ''' shown.
        ''' </summary>
        Protected Overrides Sub OnPreviewMouseUp(e As MouseButtonEventArgs)
            MyBase.OnPreviewMouseUp(e)
            If Not IsReadOnly Then
                BarManager.SetDXContextMenu(Me, MultiPredicate?.CreateFirstLevelPopupMenu(False, CurrentSheet))
            Else
                BarManager.SetDXContextMenu(Me, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' The highlight from OnDragEnter is reset here too, since a completed drop has to clear it
        ''' as well. When MultiPredicate is Nothing, the null-conditional gives Nothing, which If
        ''' treats as False, so nothing is dropped.
        ''' </summary>
        Protected Overrides Sub OnDrop(e As DragEventArgs)
            e.Handled = True
            Background = DefaultBackgroundColor
            If MultiPredicate?.AllowDrop(e) Then
                ' Nothing is passed as the first argument, so the dropped item is handed to the
                ' MultiPredicate as a whole rather than to a specific predicate.
                MultiPredicate.DropItem(Nothing, e, CurrentSheet)
            End If
        End Sub

        ''' <summary>
        ''' Only data the MultiPredicate accepts turns the area khaki. Anything else gets
        ''' DragDropEffects.None, so the cursor shows the drop is refused.
        ''' </summary>
        Protected Overrides Sub OnDragEnter(e As DragEventArgs)
            MyBase.OnDragEnter(e)
            If MultiPredicate?.AllowDrop(e) Then
                Background = DragOverBackgroundColor
            Else
                e.Effects = DragDropEffects.None
            End If
        End Sub

        Protected Overrides Sub OnDragLeave(e As DragEventArgs)
            MyBase.OnDragLeave(e)
            Background = DefaultBackgroundColor
        End Sub

#End Region ' Métodos sobrecargables

#Region "Métodos privados"

        ''' <summary>
        ''' Runs when visibility changes as well as from the property callbacks. The count is
        ''' computed later at Input priority, so several triggers in a row each queue their own
        ''' recount against the values current at that moment.
        ''' </summary>
        Private Sub CalculateVisiblePredicates() Handles MyBase.IsVisibleChanged
            Dispatcher.BeginInvoke(New Action(Sub()
                                                  SetValue(VisiblePredicatesCountProperty,
                                                           (MultiPredicate?.Predicados).EmptyIfNull(
                                                            ).Where(Function(p) p.AppliesTo(CurrentSheet)
                                                                            ).Count())
                                              End Sub), DispatcherPriority.Input)
        End Sub

        ''' <summary>
        ''' Forwards the MultiPredicate's update request to the recount.
        ''' </summary>
        Private Sub OnMultipredicateSolicitudActualizar(sender As Object, e As EventArgs)
            CalculateVisiblePredicates()
        End Sub

#End Region ' Métodos privados

    End Class

End Namespace
