#Region "Usings"
Imports System.Windows
Imports System.Windows.Input
Imports ValmeZo
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid

Imports DorsaVel
Imports DorsaVel.Behaviors

#End Region ' Usings

Namespace BellaLin.View

    Public Class RibbonButtonFilter
        Inherits BarSubItem

        ''' <summary>
        ''' Runs once before the first instance is created, so the link and strategy registrations
        ''' below are in place before DevExpress creates any link for this item type.
        ''' </summary>
        Shared Sub New()
            ' Without these registrations the base BarSubItem link and strategy would be used and
            ' the Ctrl and Ctrl+Shift click handling below would never run.
            BarItemLinkCreator.Default.RegisterObject(GetType(RibbonButtonFilter), GetType(RibbonButtonFilterLink), Function(x) New RibbonButtonFilterLink)
            BarItemLinkControlStrategyCreator.Default.RegisterObject(GetType(RibbonButtonFilterLink), GetType(RibbonButtonFilterLinkControlStrategy), Function(linkControl) New RibbonButtonFilterLinkControlStrategy(CType(linkControl, IBarItemLinkControl)))
            ' The style is looked up by type key in this XAML file, which must be compiled into
            ' the BellaLin assembly at that path.
            Dim rd As New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/BellaLin;component/View/Controles/RibbonButtonFilterStyle.xaml", UriKind.Absolute)}
            StyleProperty.OverrideMetadata(GetType(RibbonButtonFilter), New FrameworkPropertyMetadata(rd(GetType(RibbonButtonFilter))))
        End Sub

#Region "Propiedades de Dependencia"

        Public Shared ReadOnly PredicateProperty As DependencyProperty =
            DependencyProperty.Register("Predicate", GetType(PredicateBase), GetType(RibbonButtonFilter))

        ''' <summary>
        ''' Este es el predicado que va a gestionar este botón. Los cambios en
        ''' el ribbon o popups se reflejarán en él. Y los cambios en el predicado,
        ''' se verán reflejados en el botón
        ''' </summary>
        Public Property Predicate As PredicateBase
            Get
                Return CType(GetValue(PredicateProperty), PredicateBase)
            End Get
            Set(value As PredicateBase)
                SetValue(PredicateProperty, value)
            End Set
        End Property

        Public Shared ReadOnly CurrentSheetProperty As DependencyProperty =
            DependencyProperty.Register("CurrentSheet", GetType(ISheet), GetType(RibbonButtonFilter))

        Public Property CurrentSheet As ISheet
            Get
                Return CType(GetValue(CurrentSheetProperty), ISheet)
            End Get
            Set(value As ISheet)
                SetValue(CurrentSheetProperty, value)
            End Set
        End Property

        Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty =
           DependencyProperty.Register("IsReadOnly", GetType(Boolean), GetType(RibbonButtonFilter))

        Public Property IsReadOnly As Boolean
            Get
                Return CBool(GetValue(IsReadOnlyProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsReadOnlyProperty, value)
            End Set
        End Property

#End Region ' Propiedades de Dependencia

#Region "Link y ControlStrategy"

        ''' <summary>
        ''' Al crear items en ventanas o popups, tenemos que, en primer lugar, decir que esta gestión del link
        ''' y el strategy sólo se aplicará a los items que sean de tipo RibbonButtonFilter.
        '''
        ''' Utilizaremos una clase RibbonButtonFilterLink, para decirle al sistema que cuando tenga un
        ''' item de la clase RibbonButtonFilter, debe instanciar un item de tipo RibbonButtonFilterLink. Para esto
        ''' tenemos que heredar la clase BarSubItemLink.
        '''
        ''' Hacemos lo mismo con la gestión del control, heredando de BarSubItemLinkControlStrategy,
        ''' donde sobrecargamos la gestión de los eventos del ratón.
        ''' </summary>
        Private Class RibbonButtonFilterLink
            Inherits BarSubItemLink

        End Class

        Public Class RibbonButtonFilterLinkControlStrategy
            Inherits BarSubItemLinkControlStrategy

#Region "Constructor"

            Public Sub New(ByVal instance As IBarItemLinkControl)
                MyBase.New(instance)
            End Sub

#End Region ' Constructor

            Private ReadOnly Property CustomItem As RibbonButtonFilter
                Get
                    Return TryCast(Item, RibbonButtonFilter)
                End Get
            End Property

            ''' <summary>
            ''' The strategy is registered only for RibbonButtonFilterLink, so Item is expected to
            ''' be a RibbonButtonFilter whose Predicate is set before any click.
            ''' </summary>
            Public ReadOnly Property Predicate As PredicateBase
                Get
                    Return CustomItem.Predicate
                End Get
            End Property

            ''' <summary>
            ''' Marking the press as handled keeps the base class from reacting to it, so the menu
            ''' opens only from OnMouseLeftButtonUp.
            ''' </summary>
            Public Overrides Function OnPreviewMouseLeftButtonDown(ByVal e As MouseButtonEventArgs) As Boolean
                e.Handled = True
                Return e.Handled
            End Function

            Public Overrides Function OnMouseLeftButtonUp(ByVal args As MouseButtonEventArgs) As Boolean
                ' Ctrl+Shift is tested before Ctrl alone; this order decides which action runs
                ' when both keys are held.
                If Device.IsControlShiftKeyDown Then
                    Predicate.LocalizeBusinessItemOnCatalog(Me.LinksControl)
                ElseIf Device.IsControlKeyDown Then
                    Predicate.IsEnabled = Not Predicate.IsEnabled
                Else
                    ' The items are rebuilt on every plain click so the menu reflects the current
                    ' IsReadOnly and CurrentSheet values.
                    CreateLeftClickPopup()
                    ShowPopup()
                End If
                args.Handled = True
                Return args.Handled
            End Function

            Public Overrides Function OnPreviewMouseRightButtonDown(args As MouseButtonEventArgs) As Boolean
                ' The menu is built before the base call so the base handler finds the fresh menu
                ' for this click.
                CreateRightClickPopup()
                Return MyBase.OnPreviewMouseRightButtonDown(args)
            End Function

            Private Sub CreateLeftClickPopup()
                ' Clearing first keeps items from the previous click from piling up.
                CustomItem.Items.Clear()
                CustomItem.Items.AddRange(Predicate.SimplifiedPopupMenuItems(CustomItem.IsReadOnly, CustomItem.CurrentSheet, False, LinksControl))
            End Sub

            Private Sub CreateRightClickPopup()
                BarItemAttachedProperties.SetRibbonItemsPopupMenu(CustomItem, Predicate.CreatePopupMenu(CustomItem.IsReadOnly, CustomItem.CurrentSheet, False, LinksControl))
            End Sub
        End Class

#End Region ' Link y ControlStrategy

    End Class

End Namespace
