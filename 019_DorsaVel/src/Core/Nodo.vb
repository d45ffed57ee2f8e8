Imports System.Collections
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports DorsaVel.Controls

''' <summary>
''' A node whose children are items of a model: the tree adds, inserts and removes them in the model
''' when nodes are created, dropped or moved.
''' </summary>
Public Interface INodeContainer(Of T)
    Sub AddItemInModel(item As T)
    Sub InsertItemInModel(item As T, indexItem As T)
    Sub RemoveItemFromModel(item As T)
End Interface

''' <summary>
''' A node that stands for an item of a model, and can be moved to another container of it.
''' </summary>
Public Interface INodeReorganizable(Of T)
    ReadOnly Property Item As T
End Interface

''' <summary>
''' A container that refuses dropped children by default, or always.
''' </summary>
Public Interface INodeContainerRejectChildren(Of T)
    ReadOnly Property RejectChildrenByDefault As Boolean
    ReadOnly Property RejectChildrenInAnyCase As Boolean
End Interface

''' <summary>
''' A container that makes its own item from a dropped object of another type.
''' </summary>
Public Interface INodeContainerCustomChooseItemOf(Of T, U)
    Function ChooseItem(obj As U) As T
End Interface

''' <summary>
''' Drag and drop of nodes and of other elements: the object being dragged, and the start of a drag
''' once the mouse moved far enough with the button pressed.
''' </summary>
Public Class DragDropHelper

    ''' <summary>
    ''' The object of the drag under way (Nothing when there is none).
    ''' </summary>
    Public Shared Property DraggingObject As Object

    Private ReadOnly Source As UIElement
    Private StartPoint As Point?

    Public Sub New(source As UIElement)
        Me.Source = source
        AddHandler source.PreviewMouseLeftButtonDown, Sub(s, e) StartPoint = e.GetPosition(Nothing)
    End Sub

    Public Function CanDoDragDrop(e As MouseEventArgs) As Boolean
        If e.LeftButton <> MouseButtonState.Pressed OrElse StartPoint Is Nothing Then Return False
        Dim d = StartPoint.Value - e.GetPosition(Nothing)
        Return Math.Abs(d.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(d.Y) > SystemParameters.MinimumVerticalDragDistance
    End Function

    ''' <summary>
    ''' Drags the object: as <paramref name="text"/> in <paramref name="format"/> and as itself under
    ''' the name of <paramref name="type"/>.
    ''' </summary>
    Public Sub DoDragDrop(format As String, text As String, type As Type, obj As Object)
        Dim data As New DataObject(format, text)
        data.SetData(type.FullName, obj)
        DoDragDrop(data, obj)
    End Sub

    Public Sub DoDragDrop(data As DataObject, obj As Object)
        StartPoint = Nothing
        DraggingObject = obj
        Try
            DragDrop.DoDragDrop(Source, data, DragDropEffects.Copy Or DragDropEffects.Move)
        Finally
            DraggingObject = Nothing
        End Try
    End Sub

End Class

''' <summary>
''' A node of a <see cref="TreeViewExtendido"/>: its text and icons, its commands (context menu and
''' double click) and its children, which it reads with <see cref="ObtenedorHijos"/> and makes with
''' <see cref="ConstructorNodos"/> the first time it expands (or at once with <see cref="AutoLeerHijos"/>).
''' </summary>
Public Class Nodo
    Inherits TreeViewItem

    Private HijosLeidos As Boolean
    Private ReadOnly Texto_ As New TextBlock With {.VerticalAlignment = VerticalAlignment.Center}
    Private ReadOnly Iconos_ As New StackPanel With {.Orientation = Orientation.Horizontal}

    Public Sub New()
        Dim cabecera As New StackPanel With {.Orientation = Orientation.Horizontal}
        cabecera.Children.Add(Iconos_)
        cabecera.Children.Add(Texto_)
        Header = cabecera
        DragDropHelper = New DragDropHelper(Me)
        ActualizarCommand = New Comando(Literals.Update, Sub() Actualizar())
        CollapseAllCommand = New Comando(Literals.Collapse, Sub() CollapseAll(Me))
    End Sub

    Public ReadOnly Property DragDropHelper As DragDropHelper
    Public ReadOnly Property ActualizarCommand As Comando
    Public ReadOnly Property CollapseAllCommand As Comando

    Public Property Texto As String
        Get
            Return Texto_.Text
        End Get
        Set(value As String)
            Texto_.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The text that a drop of the node inserts (its <see cref="Texto"/> when not set).
    ''' </summary>
    Public Property TextoDrop As String

    Private _Icons As IEnumerable(Of ImageSource)
    ''' <summary>
    ''' The icons before the text (an empty slot leaves no space).
    ''' </summary>
    Public Property Icons As IEnumerable(Of ImageSource)
        Get
            Return _Icons
        End Get
        Set(value As IEnumerable(Of ImageSource))
            _Icons = value
            Iconos_.Children.Clear()
            For Each i In value.EmptyIfNull.Where(Function(x) x IsNot Nothing)
                Iconos_.Children.Add(New Image With {.Source = i, .Width = 16, .Height = 16, .Margin = New Thickness(0, 0, 3, 0)})
            Next
        End Set
    End Property

    Public Property Icono As ImageSource
        Get
            Return Icons?.FirstOrDefault
        End Get
        Set(value As ImageSource)
            Icons = {value}
        End Set
    End Property

    Private _Comandos As IEnumerable(Of Comando)
    ''' <summary>
    ''' The commands of the context menu (Nothing puts a separator).
    ''' </summary>
    Public Property Comandos As IEnumerable(Of Comando)
        Get
            Return _Comandos
        End Get
        Set(value As IEnumerable(Of Comando))
            _Comandos = value
            If value Is Nothing OrElse Not value.Any Then
                ContextMenu = Nothing
                Return
            End If
            Dim menu As New ContextMenu
            For Each c In value
                If c Is Nothing Then
                    menu.Items.Add(New Separator)
                Else
                    menu.Items.Add(New MenuItem With {.Header = c.Name, .Command = c, .Icon = If(c.Icono Is Nothing, Nothing, New Image With {.Source = c.Icono})})
                End If
            Next
            ContextMenu = menu
        End Set
    End Property

    ''' <summary>
    ''' The context menu as bar items (set instead of <see cref="Comandos"/>; Nothing removes the menu).
    ''' </summary>
    Public Property PopupItems As IEnumerable(Of DevExpress.Xpf.Bars.BarItem)
        Get
            Return TryCast(ContextMenu?.ItemsSource, IEnumerable(Of DevExpress.Xpf.Bars.BarItem))
        End Get
        Set(value As IEnumerable(Of DevExpress.Xpf.Bars.BarItem))
            ContextMenu = If(value Is Nothing, Nothing, New ContextMenu With {.ItemsSource = value.ToList})
        End Set
    End Property

    ''' <summary>
    ''' The command of the Delete key on the node.
    ''' </summary>
    Public Property ComandoSup As Comando

    ''' <summary>
    ''' The context menu commands when the node is one of several selected nodes.
    ''' </summary>
    Public Property ComandosGrupoSeleccionado As IEnumerable(Of Comando)

    ''' <summary>
    ''' True when the node is selected together with other nodes of its tree.
    ''' </summary>
    Public ReadOnly Property EstaCompartiendoSeleccion As Boolean
        Get
            Return IsSelected AndAlso If(TreeView?.SelectedItems(Of Nodo)().Count, 0) > 1
        End Get
    End Property

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.Key = Key.Delete AndAlso ComandoSup IsNot Nothing AndAlso IsSelected AndAlso ComandoSup.CanExecute(Nothing) Then
            ComandoSup.Execute(Nothing)
            e.Handled = True
            Return
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnContextMenuOpening(e As ContextMenuEventArgs)
        If EstaCompartiendoSeleccion AndAlso ComandosGrupoSeleccionado IsNot Nothing Then
            Dim menu As New ContextMenu With {.PlacementTarget = Me}
            For Each c In ComandosGrupoSeleccionado.Where(Function(x) x IsNot Nothing)
                menu.Items.Add(New MenuItem With {.Header = c.Name, .Command = c})
            Next
            menu.IsOpen = True
            e.Handled = True
            Return
        End If
        MyBase.OnContextMenuOpening(e)
    End Sub

    ''' <summary>
    ''' Adds the node of a new model item as a child (see <see cref="AddChildNode"/>).
    ''' </summary>
    Public Sub AddItem(item As Object)
        AddChildNode(item)
    End Sub

    ''' <summary>
    ''' The node's model changed: it re-reads its children when they were read.
    ''' </summary>
    Public Sub NotifyNodeChanged()
        If HijosLeidos Then Actualizar()
    End Sub

    Public Property ComandoDobleClick As Comando
    ''' <summary>
    ''' Reads the items of the children (given the node).
    ''' </summary>
    Public Property ObtenedorHijos As Func(Of Object, IEnumerable(Of Object))
    ''' <summary>
    ''' Makes the node of a child item.
    ''' </summary>
    Public Property ConstructorNodos As Func(Of Object, Nodo)
    ''' <summary>
    ''' Reads the warnings shown as the tooltip of the node.
    ''' </summary>
    Public Property ObtenedorAvisos As Func(Of IEnumerable(Of String))
    ''' <summary>
    ''' The node shows the expander before its children are read.
    ''' </summary>
    Public Property MostrarComoPadre As Boolean = True

    Private _AutoLeerHijos As Boolean
    ''' <summary>
    ''' The children are read as soon as the node is in the tree, not when it expands.
    ''' </summary>
    Public Property AutoLeerHijos As Boolean
        Get
            Return _AutoLeerHijos
        End Get
        Set(value As Boolean)
            _AutoLeerHijos = value
        End Set
    End Property

    Public Property AutoExpandir As Boolean
    ''' <summary>
    ''' Other nodes can be dropped on this one.
    ''' </summary>
    Public Property Dropable As Boolean = True

    ''' <summary>
    ''' The parent node (Nothing at the root).
    ''' </summary>
    Public ReadOnly Property NodoPadre As Nodo
        Get
            Return TryCast(ItemsControlFromItemContainer(Me), Nodo)
        End Get
    End Property

    ''' <summary>
    ''' The tree the node is in.
    ''' </summary>
    Public ReadOnly Property TreeView As TreeViewExtendido
        Get
            Dim p As DependencyObject = Me
            Do While p IsNot Nothing AndAlso TypeOf p IsNot TreeViewExtendido
                p = If(TypeOf p Is Visual, VisualTreeHelper.GetParent(p), LogicalTreeHelper.GetParent(p))
                If p Is Nothing Then Exit Do
            Loop
            Return TryCast(p, TreeViewExtendido)
        End Get
    End Property

    ''' <summary>
    ''' The nearest ancestor node that isn't shown as a plain parent (<see cref="MostrarComoPadre"/>).
    ''' </summary>
    Public Function PadreReal() As Nodo
        Dim p = NodoPadre
        Do While p IsNot Nothing AndAlso Not p.MostrarComoPadre
            p = p.NodoPadre
        Loop
        Return p
    End Function

    Protected Overrides Sub OnVisualParentChanged(oldParent As DependencyObject)
        MyBase.OnVisualParentChanged(oldParent)
        If ObtenedorAvisos IsNot Nothing Then
            Dim avisos = ObtenedorAvisos.Invoke().EmptyIfNull.ToList
            ToolTip = If(avisos.Any, String.Join(Environment.NewLine, avisos), Nothing)
        End If
        If Not HijosLeidos Then
            If AutoLeerHijos OrElse AutoExpandir Then
                LeerHijos()
            ElseIf MostrarComoPadre AndAlso ObtenedorHijos IsNot Nothing AndAlso Items.Count = 0 Then
                Items.Add(New TreeViewItem) ' placeholder: shows the expander until the children are read
            End If
        End If
        If AutoExpandir Then IsExpanded = True
    End Sub

    Protected Overrides Sub OnExpanded(e As RoutedEventArgs)
        If Not HijosLeidos Then LeerHijos()
        MyBase.OnExpanded(e)
    End Sub

    Private Sub LeerHijos()
        HijosLeidos = True
        Items.Clear()
        If ObtenedorHijos Is Nothing OrElse ConstructorNodos Is Nothing Then Return
        For Each i In ObtenedorHijos.Invoke(Me).EmptyIfNull
            Dim n = ConstructorNodos(i)
            If n IsNot Nothing Then Items.Add(n)
        Next
    End Sub

    ''' <summary>
    ''' Reads the children again.
    ''' </summary>
    Public Overridable Sub Actualizar()
        If HijosLeidos OrElse AutoLeerHijos Then LeerHijos()
    End Sub

    ''' <summary>
    ''' Adds the node of a child item.
    ''' </summary>
    Public Function AddChildNode(item As Object) As Nodo
        If Not HijosLeidos Then LeerHijos() : Return Items.OfType(Of Nodo).LastOrDefault
        Dim n = ConstructorNodos(item)
        Items.Add(n)
        IsExpanded = True
        Return n
    End Function

    ''' <summary>
    ''' Takes the node out of its parent (or of the tree).
    ''' </summary>
    Public Sub RemoveNode()
        Dim parent = ItemsControlFromItemContainer(Me)
        parent?.Items.Remove(Me)
    End Sub

    ''' <summary>
    ''' Selects the first node below this one of type T that the condition accepts.
    ''' </summary>
    Public Function SelectNode(Of T As Nodo)(condition As Func(Of T, Boolean)) As T
        If Not HijosLeidos Then LeerHijos()
        For Each n In Items.OfType(Of Nodo)
            If TypeOf n Is T AndAlso condition(DirectCast(n, T)) Then
                IsExpanded = True
                n.IsSelected = True
                Return DirectCast(n, T)
            End If
            Dim r = n.SelectNode(condition)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The nodes of type T below this one (and itself when <paramref name="incluirEste"/>).
    ''' </summary>
    Public Iterator Function TodosLosSubNodos(Of T As Nodo)(incluirEste As Boolean) As IEnumerable(Of T)
        If incluirEste AndAlso TypeOf Me Is T Then Yield DirectCast(Me, T)
        For Each n In Items.OfType(Of Nodo)
            For Each d In n.TodosLosSubNodos(Of T)(True)
                Yield d
            Next
        Next
    End Function

    Private Shared Sub CollapseAll(n As TreeViewItem)
        For Each c In n.Items.OfType(Of TreeViewItem)
            CollapseAll(c)
        Next
        n.IsExpanded = False
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseButtonEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If IsSelected AndAlso ComandoDobleClick IsNot Nothing Then
            e.Handled = True
            ComandoDobleClick.Execute(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Whether the node can be dragged now.
    ''' </summary>
    Protected Overridable Function CanDoDragDrop() As Boolean
        Return Dropable AndAlso Me.GetType().GetInterfaces().Any(Function(i) i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is GetType(INodeReorganizable(Of )))
    End Function

    Protected Overrides Sub OnPreviewMouseMove(e As MouseEventArgs)
        MyBase.OnPreviewMouseMove(e)
        If e.Source Is Me Then PerformNodeDragDrop(e)
    End Sub

    ''' <summary>
    ''' Starts dragging the node (as its <see cref="TextoDrop"/> text too) if the mouse moved enough.
    ''' </summary>
    Protected Sub PerformNodeDragDrop(e As MouseEventArgs)
        If CanDoDragDrop() AndAlso DragDropHelper.CanDoDragDrop(e) Then
            DragDropHelper.DoDragDrop(DataFormats.Text, If(TextoDrop, Texto), GetType(Nodo), Me)
        End If
    End Sub

    ''' <summary>
    ''' A node of the same model dropped here moves into this container: it leaves its old container's
    ''' model and joins this one's, before the node it was dropped on when that is a sibling item.
    ''' </summary>
    Protected Overrides Sub OnDrop(e As DragEventArgs)
        MyBase.OnDrop(e)
        Dim dragged = TryCast(DragDropHelper.DraggingObject, Nodo)
        If dragged Is Nothing OrElse dragged Is Me OrElse e.Handled Then Return
        Dim target As Nodo = Me
        Dim before As Object = Nothing
        If Not IsContainerOf(target, dragged) AndAlso NodoPadre IsNot Nothing AndAlso IsContainerOf(NodoPadre, dragged) Then
            before = ItemOf(Me)
            target = NodoPadre
        End If
        If Not IsContainerOf(target, dragged) Then Return
        Dim item = ItemOf(dragged)
        Dim oldParent = dragged.NodoPadre
        If oldParent IsNot Nothing AndAlso IsContainerOf(oldParent, dragged) Then CObj(oldParent).RemoveItemFromModel(item)
        dragged.RemoveNode()
        If before Is Nothing Then
            CObj(target).AddItemInModel(item)
        Else
            CObj(target).InsertItemInModel(item, before)
        End If
        target.Actualizar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A dropped object of another type becomes a new child item (the container chooses it,
    ''' <see cref="INodeContainerCustomChooseItemOf(Of T, U)"/>); False when the node takes none.
    ''' </summary>
    Public Function DropItem(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        For Each i In Me.GetType().GetInterfaces().Where(Function(x) x.IsGenericType AndAlso x.GetGenericTypeDefinition() Is GetType(INodeContainerCustomChooseItemOf(Of ,)))
            If Not i.GetGenericArguments()(1).IsInstanceOfType(obj) Then Continue For
            Dim item = i.GetMethod("ChooseItem").Invoke(Me, {obj})
            If item Is Nothing Then Return False
            CObj(Me).AddItemInModel(item)
            Dim n = AddChildNode(item)
            If n IsNot Nothing Then n.IsSelected = True
            Return True
        Next
        Return False
    End Function

    Private Shared Function ItemOf(n As Nodo) As Object
        Return n.GetType().GetProperty("Item")?.GetValue(n)
    End Function

    Private Shared Function IsContainerOf(container As Nodo, child As Nodo) As Boolean
        If Not container.Dropable Then Return False
        Dim item = ItemOf(child)
        If item Is Nothing Then Return False
        For Each i In container.GetType().GetInterfaces().Where(Function(x) x.IsGenericType AndAlso x.GetGenericTypeDefinition() Is GetType(INodeContainer(Of )))
            If Not i.GetGenericArguments()(0).IsInstanceOfType(item) Then Continue For
            Dim reject = container.GetType().GetInterfaces().FirstOrDefault(Function(x) x.IsGenericType AndAlso x.GetGenericTypeDefinition() Is GetType(INodeContainerRejectChildren(Of )) AndAlso x.GetGenericArguments()(0) Is i.GetGenericArguments()(0))
            If reject IsNot Nothing AndAlso CObj(container).RejectChildrenInAnyCase Then Return False
            Return True
        Next
        Return False
    End Function

End Class

''' <summary>
''' A folder node.
''' </summary>
Public Class NodoCarpeta
    Inherits Nodo
    Public Sub New()
        Icono = Recursos.BitmapImage("/Resources/img/16x16/folder.png")
    End Sub
End Class

Public Module ExtensionesDeNodo

    ''' <summary>
    ''' Adds the item to the model of the container and its node to the tree, and selects it.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub AddNewChild(Of T)(container As INodeContainer(Of T), item As T)
        container.AddItemInModel(item)
        Dim n = TryCast(container, Nodo)?.AddChildNode(item)
        If n IsNot Nothing Then n.IsSelected = True
    End Sub

    ''' <summary>
    ''' The descendants of type T of the element in the visual tree.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Iterator Function VisualTreeDescendants(Of T As DependencyObject)(element As DependencyObject) As IEnumerable(Of T)
        If element Is Nothing Then Return
        For i = 0 To VisualTreeHelper.GetChildrenCount(element) - 1
            Dim c = VisualTreeHelper.GetChild(element, i)
            If TypeOf c Is T Then Yield DirectCast(c, T)
            For Each d In VisualTreeDescendants(Of T)(c)
                Yield d
            Next
        Next
    End Function

End Module

Namespace Controls

    ''' <summary>
    ''' A group of the Active Directory; its children are its subgroups.
    ''' </summary>
    Public Class NodoGrupoActiveDirectory
        Inherits Nodo

        Public Sub New(group As ActiveDirectoryGroup)
            Me.Group = group
            Texto = group.Name
            Icono = Recursos.BitmapImage("/Resources/img/16x16/users_family.png")
            ObtenedorHijos = Function() group.Groups
            ConstructorNodos = Function(g) New NodoGrupoActiveDirectory(g)
        End Sub

        Public ReadOnly Property Group As ActiveDirectoryGroup

    End Class

    ''' <summary>
    ''' A user of the Active Directory.
    ''' </summary>
    Public Class NodoUsuarioActiveDirectory
        Inherits Nodo

        Public Sub New(user As ActiveDirectoryUser)
            Me.User = user
            Texto = If(String.IsNullOrEmpty(user.FullName), user.Name, $"{user.FullName} ({user.Name})")
            Icono = Recursos.BitmapImage("/Resources/img/16x16/user1.png")
            MostrarComoPadre = False
        End Sub

        Public ReadOnly Property User As ActiveDirectoryUser

    End Class

End Namespace
