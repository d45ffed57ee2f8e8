Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace Controls

    Public Module ExtensionesDeControl

        ''' <summary>
        ''' The element of the control's template with that name (Nothing when there is none or it is
        ''' of another type); the template is applied first.
        ''' </summary>
        Public Function FindTemplateElement(Of T As Class)(control As Control, name As String) As T
            control.ApplyTemplate()
            Return TryCast(control.Template?.FindName(name, control), T)
        End Function

        ''' <summary>
        ''' A control template written in XAML, with the WPF namespace as default and "x".
        ''' </summary>
        Friend Function ParseTemplate(xaml As String) As ControlTemplate
            Return DirectCast(XamlReader.Parse(
                "<ControlTemplate xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"" xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"">" &
                xaml & "</ControlTemplate>"), ControlTemplate)
        End Function

        ''' <summary>
        ''' Tells the bindings of the element's view model (<see cref="Clon"/>) that any property may
        ''' have changed.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub NotifySomePropertiesMightHaveChanged(element As FrameworkElement)
            TryCast(element.DataContext, Clon)?.NotifySomePropertiesMightHaveChanged()
        End Sub

    End Module

    ''' <summary>
    ''' An image followed by a text.
    ''' </summary>
    Public Class ImagenConTexto
        Inherits StackPanel

        Public Shared ReadOnly ImageSourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(ImageSource), GetType(ImageSource), GetType(ImagenConTexto), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
        Public Shared ReadOnly ImageSizeProperty As DependencyProperty = DependencyProperty.Register(NameOf(ImageSize), GetType(Double), GetType(ImagenConTexto), New FrameworkPropertyMetadata(16.0, AddressOf OnChanged))
        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(ImagenConTexto), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
        ''' <summary>
        ''' With no image, its room stays empty so texts of a list line up.
        ''' </summary>
        Public Shared ReadOnly KeepImageSpaceProperty As DependencyProperty = DependencyProperty.Register(NameOf(KeepImageSpace), GetType(Boolean), GetType(ImagenConTexto), New FrameworkPropertyMetadata(True, AddressOf OnChanged))

        Private ReadOnly Imagen As New Image With {.Margin = New Thickness(0, 0, 4, 0), .VerticalAlignment = VerticalAlignment.Center}
        Private ReadOnly Texto As New TextBlock With {.VerticalAlignment = VerticalAlignment.Center}

        Public Sub New()
            Orientation = Orientation.Horizontal
            Children.Add(Imagen)
            Children.Add(Texto)
            Update()
        End Sub

        Public Property ImageSource As ImageSource
            Get
                Return GetValue(ImageSourceProperty)
            End Get
            Set(value As ImageSource)
                SetValue(ImageSourceProperty, value)
            End Set
        End Property

        Public Property ImageSize As Double
            Get
                Return GetValue(ImageSizeProperty)
            End Get
            Set(value As Double)
                SetValue(ImageSizeProperty, value)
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

        Public Property KeepImageSpace As Boolean
            Get
                Return GetValue(KeepImageSpaceProperty)
            End Get
            Set(value As Boolean)
                SetValue(KeepImageSpaceProperty, value)
            End Set
        End Property

        Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, ImagenConTexto).Update()
        End Sub

        Private Sub Update()
            Imagen.Source = ImageSource
            Imagen.Width = ImageSize
            Imagen.Height = ImageSize
            Imagen.Visibility = If(ImageSource IsNot Nothing, Visibility.Visible, If(KeepImageSpace, Visibility.Hidden, Visibility.Collapsed))
            Texto.Text = Text
        End Sub

    End Class

    ''' <summary>
    ''' A text box that edits a value: the text shows the value (its DisplayMemberPath property, or
    ''' the value itself), and derived boxes parse the typed text back into the value.
    ''' </summary>
    Public Class TextBoxValue
        Inherits TextBox

        Public Shared ReadOnly ValueProperty As DependencyProperty = DependencyProperty.Register(NameOf(Value), GetType(Object), GetType(TextBoxValue), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf ValueChanged))
        Public Shared ReadOnly DisplayMemberPathProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayMemberPath), GetType(String), GetType(TextBoxValue), New FrameworkPropertyMetadata(Nothing, AddressOf ValueChanged))

        ''' <summary>
        ''' True while Value is being set from the text (the text is then left as typed).
        ''' </summary>
        Protected IsUpdatingValueFromText As Boolean
        ''' <summary>
        ''' True while the text is being written from Value.
        ''' </summary>
        Protected IsUpdatingTextFromValue As Boolean

        Public Property Value As Object
            Get
                Return GetValue(ValueProperty)
            End Get
            Set(value As Object)
                SetValue(ValueProperty, value)
            End Set
        End Property

        Public Property DisplayMemberPath As String
            Get
                Return GetValue(DisplayMemberPathProperty)
            End Get
            Set(value As String)
                SetValue(DisplayMemberPathProperty, value)
            End Set
        End Property

        Public Shared ReadOnly HasErrorProperty As DependencyProperty = DependencyProperty.Register(NameOf(HasError), GetType(Boolean), GetType(TextBoxValue))

        ''' <summary>
        ''' Set by derived boxes when the value is not valid (the template can show it).
        ''' </summary>
        Public Property HasError As Boolean
            Get
                Return GetValue(HasErrorProperty)
            End Get
            Set(value As Boolean)
                SetValue(HasErrorProperty, value)
            End Set
        End Property

        Protected Shared Sub ValueChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, TextBoxValue).OnValueChanged(e)
        End Sub

        ''' <summary>
        ''' Writes the text from the new value, unless the value came from the text.
        ''' </summary>
        Protected Overridable Sub OnValueChanged(e As DependencyPropertyChangedEventArgs)
            If IsUpdatingValueFromText Then Return
            IsUpdatingTextFromValue = True
            Text = TextoDelValue()
            IsUpdatingTextFromValue = False
        End Sub

        ''' <summary>
        ''' The text that shows the value.
        ''' </summary>
        Protected Overridable Function TextoDelValue() As String
            If Value Is Nothing Then Return String.Empty
            If String.IsNullOrEmpty(DisplayMemberPath) Then Return Value.ToString
            Return Value.GetType().GetProperty(DisplayMemberPath)?.GetValue(Value)?.ToString
        End Function

    End Class

    ''' <summary>
    ''' A <see cref="TextBoxValue"/> with a button on its right that runs <see cref="ButtonCommand"/>
    ''' (the file and folder fields open their dialogs with it).
    ''' </summary>
    Public Class TextBoxConBoton
        Inherits TextBoxValue

        Public Shared ReadOnly ButtonCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(ButtonCommand), GetType(ICommand), GetType(TextBoxConBoton))

        Shared Sub New()
            TemplateProperty.OverrideMetadata(GetType(TextBoxConBoton), New FrameworkPropertyMetadata(ParseTemplate(
                "<Border BorderBrush=""{TemplateBinding BorderBrush}"" BorderThickness=""{TemplateBinding BorderThickness}"" Background=""{TemplateBinding Background}""><DockPanel>" &
                "<Button DockPanel.Dock=""Right"" Content=""..."" MinWidth=""22"" Command=""{Binding ButtonCommand, RelativeSource={RelativeSource TemplatedParent}}""/>" &
                "<ScrollViewer x:Name=""PART_ContentHost""/></DockPanel></Border>")))
        End Sub

        Public Property ButtonCommand As ICommand
            Get
                Return GetValue(ButtonCommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(ButtonCommandProperty, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A tree of <see cref="Nodo"/>: <see cref="NodoPadre"/> is its root node (or
    ''' <see cref="Nodes"/> its root nodes).
    ''' </summary>
    Public Class TreeViewExtendido
        Inherits TreeView

        Public Shared ReadOnly NodoPadreProperty As DependencyProperty = DependencyProperty.Register(NameOf(NodoPadre), GetType(Nodo), GetType(TreeViewExtendido), New FrameworkPropertyMetadata(Nothing, AddressOf OnNodoPadreChanged))
        Public Shared ReadOnly NodesProperty As DependencyProperty = DependencyProperty.Register(NameOf(Nodes), GetType(IEnumerable), GetType(TreeViewExtendido), New FrameworkPropertyMetadata(Nothing, AddressOf OnNodesChanged))
        Public Shared ReadOnly SelectedContentProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedContent), GetType(Object), GetType(TreeViewExtendido))

        Public Event NodoPadreChanged As EventHandler

        Public Property NodoPadre As Nodo
            Get
                Return GetValue(NodoPadreProperty)
            End Get
            Set(value As Nodo)
                SetValue(NodoPadreProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The root nodes, when there are several.
        ''' </summary>
        Public Property Nodes As IEnumerable
            Get
                Return GetValue(NodesProperty)
            End Get
            Set(value As IEnumerable)
                SetValue(NodesProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The editor of the selected node, shown beside the tree by the panels that set it.
        ''' </summary>
        Public Property SelectedContent As Object
            Get
                Return GetValue(SelectedContentProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedContentProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Group nodes can be created in the tree.
        ''' </summary>
        Public Property AllowGroups As Boolean = True

        Private Shared Sub OnNodoPadreChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim tv = DirectCast(d, TreeViewExtendido)
            tv.Items.Clear()
            If e.NewValue IsNot Nothing Then tv.Items.Add(e.NewValue)
            tv.RaiseNodoPadreChanged()
        End Sub

        Private Sub RaiseNodoPadreChanged()
            RaiseEvent NodoPadreChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Nodes given as nodes are shown as they are; a model object becomes the root node of the
        ''' node class made for its type (the one whose constructor takes it).
        ''' </summary>
        Private Shared Sub OnNodesChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim tv = DirectCast(d, TreeViewExtendido)
            tv.Items.Clear()
            If e.NewValue Is Nothing Then Return
            If TypeOf e.NewValue Is IEnumerable AndAlso TypeOf e.NewValue IsNot String Then
                For Each n In DirectCast(e.NewValue, IEnumerable)
                    tv.Items.Add(If(TryCast(n, Nodo), NodoPara(n)))
                Next
            Else
                tv.NodoPadre = If(TryCast(e.NewValue, Nodo), NodoPara(e.NewValue))
            End If
        End Sub

        ''' <summary>
        ''' A node of the model: made by the node class (of the loaded assemblies) with the most specific
        ''' one-parameter constructor that takes it.
        ''' </summary>
        Private Shared Function NodoPara(model As Object) As Nodo
            Dim best As Reflection.ConstructorInfo = Nothing
            For Each a In AppDomain.CurrentDomain.GetAssemblies()
                Dim types As Type()
                Try
                    types = a.GetTypes()
                Catch ex As Reflection.ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray
                End Try
                For Each t In types.Where(Function(x) Not x.IsAbstract AndAlso GetType(Nodo).IsAssignableFrom(x))
                    For Each c In t.GetConstructors()
                        Dim ps = c.GetParameters()
                        If ps.Length <> 1 OrElse Not ps(0).ParameterType.IsInstanceOfType(model) Then Continue For
                        If best Is Nothing OrElse best.GetParameters()(0).ParameterType.IsAssignableFrom(ps(0).ParameterType) Then best = c
                    Next
                Next
            Next
            Return TryCast(best?.Invoke({model}), Nodo)
        End Function

        ''' <summary>
        ''' The nodes of the tree, depth first.
        ''' </summary>
        Public Iterator Function TodosLosNodos() As IEnumerable(Of Nodo)
            Dim pending As New Stack(Of Nodo)(Items.OfType(Of Nodo).Reverse)
            Do While pending.Count > 0
                Dim n = pending.Pop
                Yield n
                For Each c In n.Items.OfType(Of Nodo).Reverse
                    pending.Push(c)
                Next
            Loop
        End Function

        ''' <summary>
        ''' The nodes of type T of the tree.
        ''' </summary>
        Public Function SubNodos(Of T As Nodo)() As IEnumerable(Of T)
            Return TodosLosNodos().OfType(Of T).ToList
        End Function

        ''' <summary>
        ''' The selected nodes of type T.
        ''' </summary>
        Public Function SelectedItems(Of T As Nodo)() As IEnumerable(Of T)
            Return TodosLosNodos().OfType(Of T).Where(Function(n) n.IsSelected).ToList
        End Function

        ''' <summary>
        ''' Marks (bold) the nodes that the condition accepts, and unmarks the others.
        ''' </summary>
        Public Sub MarcarNodos(condition As Func(Of Nodo, Boolean))
            For Each n In TodosLosNodos()
                n.FontWeight = If(condition(n), FontWeights.Bold, FontWeights.Normal)
            Next
        End Sub

        ''' <summary>
        ''' Selects the first node of type T that the condition accepts.
        ''' </summary>
        Public Function SelectNode(Of T As Nodo)(condition As Func(Of T, Boolean)) As T
            For Each root In Items.OfType(Of Nodo)
                If TypeOf root Is T AndAlso condition(DirectCast(root, T)) Then root.IsSelected = True : Return DirectCast(root, T)
                Dim r = root.SelectNode(condition)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnSelectedItemChanged(e As RoutedPropertyChangedEventArgs(Of Object))
            MyBase.OnSelectedItemChanged(e)
            If SelectedContent IsNot Nothing AndAlso TypeOf SelectedContent Is FrameworkElement Then
                DirectCast(SelectedContent, FrameworkElement).DataContext = e.NewValue
            End If
        End Sub

    End Class

    ''' <summary>
    ''' An editable list of model items: the list, and the buttons to create, edit and delete items.
    ''' Derived lists say how an item is created (<see cref="CreateNewItem"/>) and edited
    ''' (<see cref="EditItem"/>), and call <see cref="OverrideTemplate"/> and give their item
    ''' template through <see cref="ItemTemplatePropertyKey"/>.
    ''' </summary>
    Public Class ListViewBase(Of T)
        Inherits Control

        Public Shared ReadOnly DataTargetProperty As DependencyProperty = DependencyProperty.Register(NameOf(DataTarget), GetType(ObservableCollection(Of T)), GetType(ListViewBase(Of T)), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedItem), GetType(T), GetType(ListViewBase(Of T)), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) DirectCast(d, ListViewBase(Of T)).RaiseCommandsChanged()))
        Public Shared ReadOnly ItemTemplatePropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(ItemTemplate), GetType(DataTemplate), GetType(ListViewBase(Of T)), New FrameworkPropertyMetadata(Nothing))

        ''' <summary>
        ''' Gives the list type the template of the lists (caption, buttons, list).
        ''' </summary>
        Public Shared Sub OverrideTemplate(t As Type)
            TemplateProperty.OverrideMetadata(t, New FrameworkPropertyMetadata(ParseTemplate(
                "<DockPanel><TextBlock DockPanel.Dock=""Top"" FontWeight=""Bold"" Text=""{Binding Caption, RelativeSource={RelativeSource TemplatedParent}}""/>" &
                "<StackPanel DockPanel.Dock=""Top"" Orientation=""Horizontal"">" &
                "<Button x:Name=""PART_BtnNew"" Content=""{Binding ButtonNewCaption, RelativeSource={RelativeSource TemplatedParent}}"" Command=""{Binding NewItemCommand, RelativeSource={RelativeSource TemplatedParent}}"" Margin=""2""/>" &
                "<ItemsControl ItemsSource=""{Binding AllCommands, RelativeSource={RelativeSource TemplatedParent}}""><ItemsControl.ItemsPanel><ItemsPanelTemplate><StackPanel Orientation=""Horizontal""/></ItemsPanelTemplate></ItemsControl.ItemsPanel>" &
                "<ItemsControl.ItemTemplate><DataTemplate><Button Content=""{Binding Name}"" Command=""{Binding}"" Margin=""2""/></DataTemplate></ItemsControl.ItemTemplate></ItemsControl></StackPanel>" &
                "<ListBox x:Name=""PART_List"" ItemsSource=""{Binding DataTarget, RelativeSource={RelativeSource TemplatedParent}}"" SelectedItem=""{Binding SelectedItem, RelativeSource={RelativeSource TemplatedParent}}"" ItemTemplate=""{Binding ItemTemplate, RelativeSource={RelativeSource TemplatedParent}}""/></DockPanel>")))
        End Sub

        Public Sub New()
            NewItemCommand = New Comando(Literals._New, Sub() NewItem())
            EditCommand = New Comando(Literals.Edit, Sub() Edit(SelectedItem), Function() SelectedItem IsNot Nothing)
            DeleteCommand = New Comando(Literals.Delete, Sub() Delete(SelectedItem), Function() SelectedItem IsNot Nothing)
            ItemCommands = {EditCommand, DeleteCommand}
            DataTarget = New ObservableCollection(Of T)
        End Sub

        Public Property DataTarget As ObservableCollection(Of T)
            Get
                Return GetValue(DataTargetProperty)
            End Get
            Set(value As ObservableCollection(Of T))
                SetValue(DataTargetProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The items of the list (<see cref="DataTarget"/>).
        ''' </summary>
        Public ReadOnly Property Items As ObservableCollection(Of T)
            Get
                Return DataTarget
            End Get
        End Property

        Public Property SelectedItem As T
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As T)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property

        Public ReadOnly Property ItemTemplate As DataTemplate
            Get
                Return GetValue(ItemTemplatePropertyKey.DependencyProperty)
            End Get
        End Property

        Public Overridable ReadOnly Property Caption As String
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property ButtonNewCaption As String
            Get
                Return NewItemCommand.Name
            End Get
        End Property

        Public ReadOnly Property NewItemCommand As Comando
        Public ReadOnly Property EditCommand As Comando
        Public ReadOnly Property DeleteCommand As Comando

        ''' <summary>
        ''' The commands on the selected item.
        ''' </summary>
        Public Property ItemCommands As IEnumerable(Of Comando)
        ''' <summary>
        ''' The commands on the whole list.
        ''' </summary>
        Public Property ListViewCommands As IEnumerable(Of Comando)

        Public ReadOnly Property AllCommands As IEnumerable(Of Comando)
            Get
                Return ItemCommands.EmptyIfNull.Concat(ListViewCommands.EmptyIfNull).Where(Function(c) c IsNot Nothing AndAlso c IsNot NewItemCommand).ToList
            End Get
        End Property

        Private Sub RaiseCommandsChanged()
            For Each c In AllCommands
                c.RaiseCanExecuteChanged()
            Next
        End Sub

        ''' <summary>
        ''' A new item, or Nothing when none was made.
        ''' </summary>
        Protected Overridable Function CreateNewItem() As T
            Return Nothing
        End Function

        ''' <summary>
        ''' Edits the item; a returned item other than it takes its place.
        ''' </summary>
        Protected Overridable Function EditItem(item As T) As T
            Return Nothing
        End Function

        ''' <summary>
        ''' Removes the item after asking.
        ''' </summary>
        Public Overridable Sub Delete(item As T)
            If item IsNot Nothing AndAlso UserInteraction.Question(String.Format(Literals.AskDeleteParameterBetweenQuotes, item)) Then DataTarget.Remove(item)
        End Sub

        Public Sub AddItem(item As T)
            If DataTarget Is Nothing Then DataTarget = New ObservableCollection(Of T)
            DataTarget.Add(item)
            SelectedItem = item
        End Sub

        Private Sub NewItem()
            Dim item = CreateNewItem()
            If item IsNot Nothing Then AddItem(item)
        End Sub

        Private Sub Edit(item As T)
            If item Is Nothing Then Return
            Dim r = EditItem(item)
            If r IsNot Nothing AndAlso Not Object.Equals(r, item) Then
                Dim i = DataTarget.IndexOf(item)
                If i >= 0 Then DataTarget(i) = r
            End If
        End Sub

        Protected Overridable Sub OnItemDoubleClick(item As T)
            Edit(item)
        End Sub

        Public Function FindTemplateElement(Of TE As Class)(name As String) As TE
            Return ExtensionesDeControl.FindTemplateElement(Of TE)(Me, name)
        End Function

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            Dim list = FindTemplateElement(Of ListBox)("PART_List")
            If list IsNot Nothing Then AddHandler list.MouseDoubleClick, Sub() If SelectedItem IsNot Nothing Then OnItemDoubleClick(SelectedItem)
        End Sub

    End Class

End Namespace
