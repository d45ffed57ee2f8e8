' Builds WPF controls entirely in code, without templates: each control creates its child elements
' in its constructor or rebuilds them in a dependency-property change callback.
' ControlTabNavegacion puts its own General tab in front of the child lists and titles the tab of
' a child ListBoxExtendido with that list's Header. CarpetaExtendida builds its header from
' Etiqueta and the Interactividad.ChildControls value, so a change to either one reaches the same
' UpdateHeader. TabItemCronoCollection rebuilds its toolbar only when ItemsSource changes, so its
' plain Boolean options must be set first. TabItemExportTarget and TextBoxExtendido read and write
' their data only through bindings.
Imports System.Windows.Data
Imports System.Windows.Markup

''' Plain layout controls of the "extended" family (PanelExportJob, PanelExportTarget): a vertical grid of sections, a
''' navigation tab control, a list with a header, a labelled text box, a collapsible folder with its own toolbar, an
''' editable collection, and the attached properties that place a toolbar or a context menu on an element.
Namespace Controls

    Public Enum SelectedContentTemplateMode
        [Default]
        None
    End Enum

    ''' <summary>
    ''' Only ListBoxExtendido acts on this value: Horizontal lays its items out in a row, while
    ''' Vertical and NoTabs both give a column.
    ''' </summary>
    Public Enum NavigationLayout
        Vertical
        Horizontal
        NoTabs
    End Enum

    ''' <summary>Sections one under the other.</summary>
    Public Class GridViewExtendida
        Inherits StackPanel
    End Class

    ''' <summary>
    ''' Tabs: GeneralContent first (titled General), then one tab per child (titled by the child's Header). With no child,
    ''' SelectedContent is shown alone.
    ''' </summary>
    Public Class ControlTabNavegacion
        Inherits TabControl

        ''' <summary>
        ''' Each change to GeneralContent goes to OnGeneralContentChanged, which creates the General
        ''' tab on first use and afterwards only swaps its content.
        ''' </summary>
        Public Shared ReadOnly GeneralContentProperty As DependencyProperty = DependencyProperty.Register(NameOf(GeneralContent), GetType(Object), GetType(ControlTabNavegacion), New PropertyMetadata(Nothing, Sub(d, e) DirectCast(d, ControlTabNavegacion).OnGeneralContentChanged(e)))
        ''' <summary>
        ''' A change to SelectedContent puts it in a tab of its own, but only when the control has
        ''' no other items.
        ''' </summary>
        Public Shared ReadOnly SelectedContentProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedContent), GetType(Object), GetType(ControlTabNavegacion), New PropertyMetadata(Nothing, Sub(d, e) DirectCast(d, ControlTabNavegacion).ShowSelectedContentAlone()))
        ''' <summary>
        ''' These two have no change callback, so within this class their values are only stored;
        ''' the defaults are the enums' first members, Default and Vertical.
        ''' </summary>
        Public Shared ReadOnly SelectedContentTemplateProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedContentTemplate), GetType(SelectedContentTemplateMode), GetType(ControlTabNavegacion))
        Public Shared ReadOnly LayoutProperty As DependencyProperty = DependencyProperty.Register(NameOf(Layout), GetType(NavigationLayout), GetType(ControlTabNavegacion))

        ''' <summary>
        ''' Both tabs are created lazily and then reused, so repeated changes never add a second
        ''' General tab or a second standalone tab.
        ''' </summary>
        Private GeneralTab As TabItem
        Private AloneTab As TabItem

        Public Property GeneralContent As Object
            Get
                Return GetValue(GeneralContentProperty)
            End Get
            Set(value As Object)
                SetValue(GeneralContentProperty, value)
            End Set
        End Property

        Public Property SelectedContent As Object
            Get
                Return GetValue(SelectedContentProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedContentProperty, value)
            End Set
        End Property

        Public Property SelectedContentTemplate As SelectedContentTemplateMode
            Get
                Return GetValue(SelectedContentTemplateProperty)
            End Get
            Set(value As SelectedContentTemplateMode)
                SetValue(SelectedContentTemplateProperty, value)
            End Set
        End Property

        Public Property Layout As NavigationLayout
            Get
                Return GetValue(LayoutProperty)
            End Get
            Set(value As NavigationLayout)
                SetValue(LayoutProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Inserting at index 0 keeps General first even when child lists were added before it.
        ''' Setting SelectedIndex to 0 then shows it, so each new GeneralContent value also makes
        ''' the General tab the selected one.
        ''' </summary>
        Private Sub OnGeneralContentChanged(e As DependencyPropertyChangedEventArgs)
            If GeneralTab Is Nothing Then
                GeneralTab = New TabItem With {.Header = Literals.General}
                Items.Insert(0, GeneralTab)
            End If
            GeneralTab.Content = e.NewValue
            SelectedIndex = 0
        End Sub

        Private Sub ShowSelectedContentAlone()
            ' The guard lets through only an empty control or one whose single item is the
            ' standalone tab. With AloneTab Nothing and two child lists, 2 > 0 returns. With
            ' AloneTab present and a count of 1, 1 > 1 is false, so its content is refreshed. A
            ' General tab that already exists also counts as an item, and then SelectedContent is
            ' not shown alone.
            If Items.Count > If(AloneTab Is Nothing, 0, 1) Then Return
            If AloneTab Is Nothing Then
                AloneTab = New TabItem With {.Header = Literals.General}
                Items.Add(AloneTab)
            End If
            AloneTab.Content = SelectedContent
            SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Copies the Header of a child ListBoxExtendido to its generated TabItem once, when the
        ''' container is prepared; a later Header change is not carried over. Items that are already
        ''' TabItems, such as the General tab, fail the cast and keep their own header.
        ''' </summary>
        Protected Overrides Sub PrepareContainerForItemOverride(element As DependencyObject, item As Object)
            MyBase.PrepareContainerForItemOverride(element, item)
            Dim list = TryCast(item, ListBoxExtendido)
            If list IsNot Nothing AndAlso TypeOf element Is TabItem Then DirectCast(element, TabItem).Header = list.Header
        End Sub
    End Class

    ''' <summary>A list with a header (the tab title when inside a ControlTabNavegacion).</summary>
    Public Class ListBoxExtendido
        Inherits ListBox

        Public Shared ReadOnly HeaderProperty As DependencyProperty = DependencyProperty.Register(NameOf(Header), GetType(Object), GetType(ListBoxExtendido))
        Public Shared ReadOnly SelectedContentProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedContent), GetType(Object), GetType(ListBoxExtendido))
        Public Shared ReadOnly SelectedContentTemplateProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedContentTemplate), GetType(SelectedContentTemplateMode), GetType(ListBoxExtendido))
        ''' <summary>
        ''' The default is Vertical, and the callback runs only on a change, so the ListBox keeps
        ''' its own items panel until Layout is set to another value.
        ''' </summary>
        Public Shared ReadOnly LayoutProperty As DependencyProperty = DependencyProperty.Register(NameOf(Layout), GetType(NavigationLayout), GetType(ListBoxExtendido), New PropertyMetadata(NavigationLayout.Vertical, Sub(d, e) DirectCast(d, ListBoxExtendido).OnLayoutChanged()))

        Public Property Header As Object
            Get
                Return GetValue(HeaderProperty)
            End Get
            Set(value As Object)
                SetValue(HeaderProperty, value)
            End Set
        End Property

        Public Property SelectedContent As Object
            Get
                Return GetValue(SelectedContentProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedContentProperty, value)
            End Set
        End Property

        Public Property SelectedContentTemplate As SelectedContentTemplateMode
            Get
                Return GetValue(SelectedContentTemplateProperty)
            End Get
            Set(value As SelectedContentTemplateMode)
                SetValue(SelectedContentTemplateProperty, value)
            End Set
        End Property

        Public Property Layout As NavigationLayout
            Get
                Return GetValue(LayoutProperty)
            End Get
            Set(value As NavigationLayout)
                SetValue(LayoutProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Each call builds a new StackPanel items panel: Horizontal gives a row, while Vertical
        ''' and NoTabs give a column. Switching from Horizontal back to Vertical therefore leaves a
        ''' vertical StackPanel, not the ListBox's original panel.
        ''' </summary>
        Private Sub OnLayoutChanged()
            Dim panel As New FrameworkElementFactory(GetType(StackPanel))
            panel.SetValue(StackPanel.OrientationProperty, If(Layout = NavigationLayout.Horizontal, Orientation.Horizontal, Orientation.Vertical))
            ItemsPanel = New ItemsPanelTemplate(panel)
        End Sub
    End Class

    Public Class ListBoxItemExtendido
        Inherits ListBoxItem
    End Class

    ''' <summary>A text box with its label (Etiqueta) before it.</summary>
    Public Class TextBoxExtendido
        Inherits HeaderedContentControl

        ''' <summary>
        ''' Etiqueta is mirrored into the inherited Header, which the HeaderedContentControl shows
        ''' before the text box.
        ''' </summary>
        Public Shared ReadOnly EtiquetaProperty As DependencyProperty = DependencyProperty.Register(NameOf(Etiqueta), GetType(String), GetType(TextBoxExtendido), New PropertyMetadata(Nothing, Sub(d, e) DirectCast(d, TextBoxExtendido).Header = e.NewValue))
        ''' <summary>
        ''' Binds two-way by default, so an outer binding on Text receives what the user types.
        ''' </summary>
        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(TextBoxExtendido), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

        Public Sub New()
            Dim box As New TextBox
            ' Links the inner TextBox to this control's Text in both directions. No
            ' UpdateSourceTrigger is set, and TextBox.Text writes back on lost focus by default,
            ' so Text changes when the box loses focus, not on each key.
            box.SetBinding(TextBox.TextProperty, New Binding(NameOf(Text)) With {.Source = Me, .Mode = BindingMode.TwoWay})
            Content = box
        End Sub

        Public Property Etiqueta As String
            Get
                Return GetValue(EtiquetaProperty)
            End Get
            Set(value As String)
                SetValue(EtiquetaProperty, value)
            End Set
        End Property

        Public Property Text As String
            Get
                Return GetValue(TextProperty)
            End Get
            Set(value As String)
                SetValue(TextProperty, value)
            End Set
        End Property
    End Class

    ''' <summary>A collapsible section titled Etiqueta; the controls set by Interactividad.ChildControls go beside the title.</summary>
    Public Class CarpetaExtendida
        Inherits Expander

        ''' <summary>
        ''' Setting Etiqueta rebuilds the whole header through UpdateHeader.
        ''' </summary>
        Public Shared ReadOnly EtiquetaProperty As DependencyProperty = DependencyProperty.Register(NameOf(Etiqueta), GetType(String), GetType(CarpetaExtendida), New PropertyMetadata(Nothing, Sub(d, e) DirectCast(d, CarpetaExtendida).UpdateHeader()))

        Public Sub New()
            ' This is a local value, so the section starts open unless a binding or a XAML
            ' attribute sets IsExpanded after construction.
            IsExpanded = True
        End Sub

        Public Property Etiqueta As String
            Get
                Return GetValue(EtiquetaProperty)
            End Get
            Set(value As String)
                SetValue(EtiquetaProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Builds a new DockPanel on each call, with the title first and the ChildControls element
        ''' last. Because a DockPanel's last child fills the remaining space by default, the toolbar
        ''' takes the rest of the header width.
        ''' </summary>
        Friend Sub UpdateHeader()
            Dim header As New DockPanel
            header.Children.Add(New TextBlock With {.Text = Etiqueta, .VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(0, 0, 8, 0)})
            ' A ChildControls value that is not a UIElement is ignored here, and the header then
            ' holds only the title.
            Dim children = TryCast(Interactividad.GetChildControls(Me), UIElement)
            If children IsNot Nothing Then
                ' A WPF element may have only one parent, so the toolbar is taken out of the
                ' header panel built by the previous call before it joins the new one. Without
                ' this step the second call would throw. Only a parent that is a Panel is
                ' detached.
                TryCast(TryCast(children, FrameworkElement)?.Parent, Panel)?.Children.Remove(children)
                header.Children.Add(children)
            End If
            Me.Header = header
        End Sub
    End Class

    ''' <summary>Attached: controls an element shows with its own (a folder's toolbar).</summary>
    Public NotInheritable Class Interactividad
        ''' <summary>
        ''' The private constructor means the class only hosts the attached property and its
        ''' accessors.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The callback refreshes the header only on a CarpetaExtendida; on any other element the
        ''' value is stored and nothing else happens.
        ''' </summary>
        Public Shared ReadOnly ChildControlsProperty As DependencyProperty = DependencyProperty.RegisterAttached("ChildControls", GetType(Object), GetType(Interactividad), New PropertyMetadata(Nothing, Sub(d, e) TryCast(d, CarpetaExtendida)?.UpdateHeader()))

        Public Shared Function GetChildControls(element As DependencyObject) As Object
            Return element.GetValue(ChildControlsProperty)
        End Function

        Public Shared Sub SetChildControls(element As DependencyObject, value As Object)
            element.SetValue(ChildControlsProperty, value)
        End Sub
    End Class

    ''' <summary>Attached: the context menu of an element (settable from a style).</summary>
    Public NotInheritable Class ElementExtension
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Copies the value into FrameworkElement.ContextMenu, which lets a style set the menu
        ''' through this attached property. Setting Nothing clears the element's menu, and on an
        ''' element that is not a FrameworkElement the value is only stored.
        ''' </summary>
        Public Shared ReadOnly ContextMenuProperty As DependencyProperty = DependencyProperty.RegisterAttached("ContextMenu", GetType(ContextMenu), GetType(ElementExtension), New PropertyMetadata(Nothing, Sub(d, e) If TypeOf d Is FrameworkElement Then DirectCast(d, FrameworkElement).ContextMenu = e.NewValue))

        Public Shared Function GetContextMenu(element As DependencyObject) As ContextMenu
            Return element.GetValue(ContextMenuProperty)
        End Function

        Public Shared Sub SetContextMenu(element As DependencyObject, value As ContextMenu)
            element.SetValue(ContextMenuProperty, value)
        End Sub
    End Class

    Public Class MenuContextualExtendido
        Inherits ContextMenu
    End Class

    Public Class ElementMenuItemExtended
        Inherits MenuItem
    End Class

    ''' <summary>
    ''' Edits a collection (ItemsSource, an IList): the items in a list; Delete removes the selected one (common buttons);
    ''' one button per concrete type of the element type adds a new item of it (custom create buttons).
    ''' </summary>
    Public Class TabItemCronoCollection
        Inherits ContentControl

        ''' <summary>
        ''' Every ItemsSource change, including a change to Nothing, runs Rebuild.
        ''' </summary>
        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(ItemsSource), GetType(IEnumerable), GetType(TabItemCronoCollection), New PropertyMetadata(Nothing, Sub(d, e) DirectCast(d, TabItemCronoCollection).Rebuild()))

        ''' <summary>
        ''' One ListBox is reused across rebuilds; MinHeight 100 keeps an empty collection from
        ''' collapsing the area.
        ''' </summary>
        Private ReadOnly List As New ListBox With {.MinHeight = 100}

        Public Property ItemsSource As IEnumerable
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As IEnumerable)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' These are plain CLR properties read only inside Rebuild, so changing them after
        ''' ItemsSource is set has no effect until ItemsSource changes again.
        ''' </summary>
        Public Property ShowCommonButtons As Boolean = True
        Public Property ShowDefaultButtons As Boolean = True
        Public Property ShowCreateCustomButtons As Boolean

        Private Sub Rebuild()
            List.ItemsSource = ItemsSource
            Dim buttons As New ToolBar
            ' Editing needs an IList; any other IEnumerable is shown in the list with an empty
            ' toolbar.
            Dim items = TryCast(ItemsSource, IList)
            If items IsNot Nothing AndAlso ShowCreateCustomButtons Then
                ' Takes the element type from the first IEnumerable(Of T) found among the runtime
                ' type's interfaces and the type itself. For a List(Of Shape) the result is Shape,
                ' while a non-generic ArrayList yields Nothing and so gets no create buttons.
                Dim elementType = ItemsSource.GetType.GetInterfaces.Concat({ItemsSource.GetType}).Where(Function(t) t.IsGenericType AndAlso t.GetGenericTypeDefinition Is GetType(IEnumerable(Of ))).Select(Function(t) t.GetGenericArguments(0)).FirstOrDefault
                If elementType IsNot Nothing Then
                    ' Candidates come only from the element type's own assembly. Each must be a
                    ' non-abstract class assignable to the element type, which includes the
                    ' element type itself, and must have a public parameterless constructor so
                    ' Activator.CreateInstance can build it.
                    For Each t In elementType.Assembly.GetTypes.Where(Function(c) c.IsClass AndAlso Not c.IsAbstract AndAlso elementType.IsAssignableFrom(c) AndAlso c.GetConstructor(Type.EmptyTypes) IsNot Nothing)
                        ' Each button's lambda captures its own copy of the type, so every button
                        ' creates the type whose name it shows.
                        Dim concrete = t
                        ' The button shows the type's short Name. The new item appears in the list
                        ' only if the collection raises collection-change notifications.
                        buttons.Items.Add(New Button With {.Content = concrete.Name, .Command = New Comando(Sub() items.Add(Activator.CreateInstance(concrete)))})
                    Next
                End If
            End If
            If items IsNot Nothing AndAlso (ShowCommonButtons OrElse ShowDefaultButtons) Then
                ' Added after the create buttons, so Delete is last on the toolbar. Either flag
                ' shows it, and it does nothing when no item is selected.
                buttons.Items.Add(New Button With {.Content = Literals.Delete, .Command = New Comando(Sub() If List.SelectedItem IsNot Nothing Then items.Remove(List.SelectedItem))})
            End If
            Dim panel As New DockPanel
            ' The toolbar is docked on top, and the ListBox, added last, fills the rest of the
            ' panel.
            DockPanel.SetDock(buttons, Dock.Top)
            panel.Children.Add(buttons)
            panel.Children.Add(List)
            Content = panel
        End Sub
    End Class

    ''' <summary>The export target of the job being edited (DataContext: PanelExportJob): its text, edit and create.</summary>
    Public Class TabItemExportTarget
        Inherits ContentControl

        Public Sub New()
            Dim panel As New StackPanel With {.Margin = New Thickness(4)}
            Dim text As New TextBlock
            ' All binding paths resolve against the inherited DataContext; Target is shown as
            ' text.
            text.SetBinding(TextBlock.TextProperty, New Binding("Target"))
            Dim edit As New Button With {.Content = Literals.Edit, .Margin = New Thickness(0, 4, 0, 0)}
            edit.SetBinding(Button.CommandProperty, New Binding("EditTargetCommand"))
            ' Together with the command's CanExecute, this binding keeps the button enabled only
            ' while ExistTarget is true.
            edit.SetBinding(Button.IsEnabledProperty, New Binding("ExistTarget"))
            ' The command receives the DatabaseTarget type as its parameter, naming the kind of
            ' target to create.
            Dim create As New Button With {.Content = Literals._New, .Margin = New Thickness(0, 4, 0, 0), .CommandParameter = GetType(DatabaseTarget)}
            create.SetBinding(Button.CommandProperty, New Binding("CreateTargetCommand"))
            panel.Children.Add(text)
            panel.Children.Add(edit)
            panel.Children.Add(create)
            Content = panel
        End Sub
    End Class

End Namespace
