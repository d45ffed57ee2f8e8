Imports System.ComponentModel
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Core.Native
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Threading

Namespace Sydadex.Etl.View
Partial Public Class MainWindow

    Public Overrides ReadOnly Property IsAnyDocumentOpened As Boolean
        Get
            ' False both when no project is loaded and when MainViewModel is not yet set.
            Return MainViewModel?.Project IsNot Nothing
        End Get
    End Property

    Friend ReadOnly MainViewModel As MainViewModel

    Friend Event SelectedTabChanged(newSelected As TabBase, oldSelected As TabBase)

    Public Sub New()

        InitializeComponent()
        ' One App instance is shared by the code view, the view model and both backstage panels.
        Dim newApp As New App()
        CodeView.App = newApp

        MainViewModel = New MainViewModel(newApp, Me)
        DataContext = MainViewModel
        PanelAbrir.EstablecerDataContext(newApp)
        PanelNuevo.EstablecerDataContext(newApp)
        AddHandler MainViewModel.PropertyChanged, Sub(s, e) If e.PropertyName = NameOf(MainViewModel.Project) Then ShowProjectTrees()
        ' A project given on the command line is already open here (MainViewModel's constructor opens it).
        ShowProjectTrees()
    End Sub

    ''' <summary>
    ''' The trees at the left show the open project: the databases of its connections (their schemas, tables and
    ''' routines, with their commands) and its jobs folder (the job files and their workflows).
    ''' </summary>
    Private Sub ShowProjectTrees()
        Dim p = MainViewModel.Project
        TreeViewDatabase.NodoPadre = If(p Is Nothing, Nothing, New NodoCarpetaBasesDatos(p))
        TreeViewArchivo.NodoPadre = If(p Is Nothing, Nothing, New NodeJobs(p))
    End Sub

    ''' <summary>
    ''' Lanza el evento "SelectedTabChanged" cuando cambia la pestaña seleccionada en el editor de código.
    ''' </summary>
    Private Sub RaiseTabSeleccionadoCambiado(newSelected As TabBase, oldSelected As TabBase) Handles CodeView.SelectedTabChanged
        RaiseEvent SelectedTabChanged(newSelected, oldSelected)
    End Sub

    ''' <summary>
    ''' Devuelve la pestaña seleccionada en el editor de código.
    ''' </summary>
    Public Function TabSeleccionado() As Object
        Return CodeView.TabSeleccionado
    End Function

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Asked on every close attempt. The window stays open whenever CanCloseProject returns
        ' False.
        e.Cancel = Not MainViewModel.CanCloseProject()
    End Sub

    Private Sub Window_Activated(sender As Object, e As EventArgs)
        ' Revisar si los archivos abiertos se modificaron fuera de la aplicación
        Dispatcher.BeginInvoke(Sub()
                                   If CodeView IsNot Nothing Then
                                       CodeView.RevisarModificacionesExternas()
                                   End If
                               End Sub, DispatcherPriority.Render)
    End Sub

    ''' <summary>
    ''' DirectCast throws if the parameter is not an SydadexFile.
    ''' </summary>
    Public Property AbrirSydadexFileCommand As Object = New Comando(Sub(o) AbrirSydadexFile(DirectCast(o, SydadexFile)))

    Private Sub AbrirSydadexFile(sydadexFile As SydadexFile)
        MainWindow?.CodeView?.AbrirEnEditor(sydadexFile)
    End Sub
End Class

''' <summary>
''' Extiende RibbonControl para saltarse el comportamiento de abrir el popup del Ribbon
''' cuando se hace click sobre algún control de desplegable de tipo galería (CodeCompletionMode, por ejemplo)
''' </summary>
Public Class MyRibbonControl
    Inherits DevExpress.Xpf.Ribbon.RibbonControl

    ''' <summary>
    ''' Omite el procesamiento base cuando el click proviene de un control de galería
    ''' </summary>
    ''' <param name="e">args</param>
    Protected Overrides Sub OnPreviewMouseUp(e As Input.MouseButtonEventArgs)
        ' Only Visual sources are tested, since the parent search walks the visual tree. Any click
        ' under a GalleryControl skips the base handling entirely, so the ribbon never reacts to
        ' it.
        If TypeOf e.OriginalSource Is Media.Visual AndAlso LayoutHelper.FindParentObject(Of GalleryControl)(DirectCast(e.OriginalSource, DependencyObject)) IsNot Nothing Then
            Return
        End If
        MyBase.OnPreviewMouseUp(e)
    End Sub
End Class

''' <summary>
''' Nodo de diagrama con el menú contextual de instrucciones por defecto del proyecto
''' </summary>
Public Class DiagramNodeProperties
    Inherits DiagramNodeBase

    Public Sub New(project As Proyecto, sqlDiagram As Sql.IDiagram)
        MyBase.New(sqlDiagram)
        ' Sub-diagrams get the same node type with the same project, so every nesting level has
        ' the same context menu.
        ConstructorHijos = Function(subDiagram) New DiagramNodeProperties(project, subDiagram)

        Dim vMenu = New DevExpress.Xpf.Bars.PopupMenu
        ExtensionesDeTabla.AddDefaultInstructionCommandsToPopUp(Me, DefaultExecutionOptions(project), vMenu, Me.Text)

        DevExpress.Xpf.Bars.BarManager.SetDXContextMenu(Me, vMenu)
    End Sub

    Protected Overrides Function LinkCommands(link As MindFusion.Diagramming.Wpf.DiagramLink, join As Common.JoinBase) As IEnumerable(Of Comando)
        ' Links in this diagram offer no commands.
        Return {}
    End Function
End Class

Public Class NodeApiCatalogList
    Inherits NodoCarpeta
    Implements INodeContainer(Of Common.IApiCatalogDefinitionBase)

    Public ReadOnly Property CatalogDefinitions As List(Of IApiCatalogDefinitionBase)

    Public ReadOnly Property Project As Proyecto

    Public Sub New(list As List(Of IApiCatalogDefinitionBase), p As Proyecto)
        MyBase.New()
        MostrarComoPadre = False
        CatalogDefinitions = list
        Project = p
        ' Children are read from the same list that CatalogDefinitions holds, so model edits show
        ' up the next time children are fetched.
        ObtenedorHijos = Function() list
        ConstructorNodos = Function(item) ChildBuilder(item)
        Comandos = {NewDirectoryCommand, NewCatalogCommand}
    End Sub

    Private Function ChildBuilder(def As IApiCatalogDefinitionBase) As Nodo
        ' Anything that is not an ApiCatalogDefinition is built as a directory node.
        If TypeOf def Is ApiCatalogDefinition Then
            Return New NodeApiCatalogDefinition(def)
        Else
            Return New NodeApiCatalogDirectory(def, Project)
        End If
    End Function
    Public ReadOnly Property NewDirectoryCommand As New Comando(Literals.NewFolder, Sub() NewDirectory()) With {.Icono = BitmapImage("Resources/img/16x16/folder.png")}

    Public ReadOnly Property NewCatalogCommand As New Comando(Literals.NewCatalog, Sub() NewCatalog()) With {.Icono = BitmapImage("Resources/img/16x16/book_open.png")}

    Public Sub AddItemInModel(item As IApiCatalogDefinitionBase) Implements INodeContainer(Of IApiCatalogDefinitionBase).AddItemInModel
        CatalogDefinitions.Add(item)
    End Sub

    Public Sub InsertItemInModel(item As IApiCatalogDefinitionBase, indexItem As IApiCatalogDefinitionBase) Implements INodeContainer(Of IApiCatalogDefinitionBase).InsertItemInModel
        CatalogDefinitions.InsertAt(item, indexItem)
    End Sub

    Public Sub RemoveItemFromModel(item As IApiCatalogDefinitionBase) Implements INodeContainer(Of IApiCatalogDefinitionBase).RemoveItemFromModel
        CatalogDefinitions.Remove(item)
    End Sub

    Private Sub NewDirectory()
        Dim panel = PanelCampoTexto.AskText(New PanelTextFieldOptions() With {.Description = Literals.FolderName, .ValidateFunction = AddressOf ValidateFolderName})
        If panel.IsAccepted Then
            ' Items starts as an empty list so the new folder can take children at once.
            Me.AddNewChild(New ApiCatalogDirectory With {.Name = panel.Value, .Items = New List(Of IApiCatalogDefinitionBase)})
        End If
    End Sub

    Protected Function ValidateFolderName(name As String) As Boolean
        If name.IsNullOrEmpty Then
            Common.UserInteraction.Box(Literals.YouMustSpecifyAValidFolderName)
            Return False
        End If
        Return True
    End Function

    Private Sub NewCatalog()
        Dim panel As New Reports.PanelSeleccionCatalogo()
        If panel.ShowDialog() Then
            ' The catalog location is stored relative to the project folder, not as the path the
            ' panel returned.
            Me.AddNewChild(New ApiCatalogDefinition With {.Location = panel.SelectedCatalogLocation.RelativePathFrom(Project.Carpeta.ToDirectoryLocation)})
        End If
    End Sub
End Class
End Namespace
