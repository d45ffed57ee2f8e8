Imports System.Windows.Controls
Imports System.Windows.Input
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel.Reports

''' <summary>
''' Root node of a catalog view: one child per business item of the view. Items go to the receiver
''' on double click and are dragged as themselves (folders only when allowDragFolders).
''' </summary>
Public Class NodeCatalogView
    Inherits Nodo

    Public ReadOnly Property View As CatalogViewBase

    Public Sub New(view As CatalogViewBase, receptor As IBusinessItemReceiver, allowDragFolders As Boolean)
        Me.View = view
        Texto = view?.Name
        AutoLeerHijos = True
        IsExpanded = True
        ObtenedorHijos = Function() view?.BusinessItemsViews.EmptyIfNull()
        ConstructorNodos = Function(o) New NodeBusinessItemView(CType(o, BusinessItemView), receptor, allowDragFolders)
    End Sub

    Public Sub AddItem(node As Nodo)
        Items.Add(node)
    End Sub
End Class

''' <summary>
''' Node of one business item (or folder) of a catalog view.
''' </summary>
Public Class NodeBusinessItemView
    Inherits Nodo

    Public ReadOnly Property Item As BusinessItemView
    Private ReadOnly AllowDragFolders As Boolean

    Public ReadOnly Property OpenDocumentationCommand As Comando
    Public ReadOnly Property OpenCatalogDocumentationCommand As Comando

    Public Sub New(item As BusinessItemView, receptor As IBusinessItemReceiver, allowDragFolders As Boolean)
        Me.Item = item
        Me.AllowDragFolders = allowDragFolders
        Texto = Objeto?.Name
        ObtenedorHijos = Function() item.Items.EmptyIfNull()
        ConstructorNodos = Function(o) New NodeBusinessItemView(CType(o, BusinessItemView), receptor, allowDragFolders)
        OpenDocumentationCommand = New Comando(Literals.ShowDocumentation, Sub() Objeto.OpenItemDocumentation())
        OpenCatalogDocumentationCommand = New Comando(Literals.ShowCatalogDocumentation, Sub() Objeto.OpenCatalogDocumentation())
        If Objeto IsNot Nothing Then
            Comandos = {If(Objeto.IsDocumented, OpenDocumentationCommand, OpenCatalogDocumentationCommand)}
            If Not Objeto.EsCarpeta AndAlso receptor IsNot Nothing Then
                ComandoDobleClick = New Comando(Sub() receptor.RecibirObjeto(Objeto))
            End If
        End If
    End Sub

    Public ReadOnly Property Objeto As ICommonBusinessItem
        Get
            Return Item?.BusinessItem
        End Get
    End Property

    Protected Overrides Function CanDoDragDrop() As Boolean
        Return Objeto IsNot Nothing AndAlso (AllowDragFolders OrElse Not Objeto.EsCarpeta)
    End Function

    ''' <summary>The business item itself is dragged, so panels and filter areas take it.</summary>
    Protected Overrides Sub OnPreviewMouseMove(e As MouseEventArgs)
        If e.Source Is Me AndAlso CanDoDragDrop() AndAlso DragDropHelper.CanDoDragDrop(e) Then
            DragDropHelper.DoDragDrop(DataFormats.Text, Texto, GetType(ICommonBusinessItem), Objeto)
        End If
    End Sub
End Class

Namespace Reports

    ''' <summary>
    ''' The catalog tree of a dashboard (its full view). A double-clicked item goes to the nearest
    ''' IBusinessItemReceiver around the control (the window content, which puts it in the selected
    ''' panel); a filter item is raised as ObjetoFiltradoDoubleClick, to filter the report.
    ''' </summary>
    Public Class ControlCatalogo
        Inherits ContentControl
        Implements IBusinessItemReceiver

        Public Shared ReadOnly CatalogProperty As DependencyProperty = DependencyProperty.Register(NameOf(Catalog), GetType(ICommonCatalog), GetType(ControlCatalogo),
            New FrameworkPropertyMetadata(Sub(d, e) CType(d, ControlCatalogo).LoadCatalog()))

        Public Event ObjetoFiltradoDoubleClick(sender As Object, objetoFiltrado As ObjetoFiltrado)

        Private ReadOnly Tree As New TreeViewExtendido

        Public Sub New()
            Content = Tree
        End Sub

        Public Property Catalog As ICommonCatalog
            Get
                Return GetValue(CatalogProperty)
            End Get
            Set(value As ICommonCatalog)
                SetValue(CatalogProperty, value)
            End Set
        End Property

        Public Function TreeViewCatalog() As TreeView
            Return Tree
        End Function

        Private Sub LoadCatalog()
            Tree.Items.Clear()
            If Catalog IsNot Nothing Then
                Tree.Items.Add(New NodeCatalogView(New CustomCatalogView(Catalog), Me, False))
            End If
        End Sub

        Public Sub RecibirObjeto(o As ICommonBusinessItem) Implements IBusinessItemReceiver.RecibirObjeto
            If o.EsFiltro Then
                RaiseEvent ObjetoFiltradoDoubleClick(Me, New ObjetoFiltrado(o, Enumerable.Empty(Of Object)()))
                Return
            End If
            Dim p As DependencyObject = Me
            Do
                p = If(LogicalTreeHelper.GetParent(p), System.Windows.Media.VisualTreeHelper.GetParent(p))
            Loop Until p Is Nothing OrElse TypeOf p Is IBusinessItemReceiver
            TryCast(p, IBusinessItemReceiver)?.RecibirObjeto(o)
        End Sub

    End Class

End Namespace
