' Shows a list of Endpoint items, each drawn as a green cube icon beside its Name, and opens
' PanelApiEndpoint to create or edit them against the catalog set on the control. The shared
' constructor sets up the item template once for the type. The instance constructor renames the
' new and edit commands. A new Endpoint reaches the list only when the panel reports success.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo.Language
Imports DralaZa
Imports DorsaVel.Controls

Namespace RestApi
Public Class ListViewApiEndpoints

    Inherits ListViewBase(Of Endpoint)

    ''' <summary>
    ''' Dependency property so the catalog can be bound from XAML; its value is passed to
    ''' PanelApiEndpoint on every create and edit.
    ''' </summary>
    Public Shared ReadOnly CatalogProperty As DependencyProperty = _
        DependencyProperty.Register("Catalog", GetType(Common.ICommonCatalog), GetType(ListViewApiEndpoints))

    Public Property Catalog As Common.ICommonCatalog
        Get
            Return GetValue(CatalogProperty)
        End Get
        Set(value As Common.ICommonCatalog)
            SetValue(CatalogProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The item template is overridden as default metadata for this type only, so other
    ''' ListViewBase(Of Endpoint) subclasses keep their own.
    ''' </summary>
    Shared Sub New()

        ListViewBase(Of Endpoint).OverrideTemplate(GetType(ListViewApiEndpoints))

        Dim vis As New FrameworkElementFactory(GetType(ImagenConTexto))
        vis.SetValue(ImagenConTexto.ImageSourceProperty, Recursos.BitmapImage("/Resources/img/16x16/cube_green.png"))
        vis.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        ' The binding resolves against each row's Endpoint, so the text follows its Name.
        vis.SetValue(ImagenConTexto.TextProperty, New System.Windows.Data.Binding("Name"))

        Dim template As New DataTemplate
        template.VisualTree = vis

        ListViewBase(Of Endpoint).ItemTemplatePropertyKey.OverrideMetadata( _
            GetType(ListViewApiEndpoints), New FrameworkPropertyMetadata(template))
    End Sub


    Public Overrides ReadOnly Property Caption As String
        Get
            Return "Endpoints"
        End Get
    End Property
    Public Sub New()

        Me.NewItemCommand.Name = Literals.NewEndpoint
        Me.EditCommand.Name = Literals.EditEndpoint
    End Sub

    Protected Overrides Function CreateNewItem() As Endpoint
        Dim de As New Endpoint
        If PanelApiEndpoint.Show(de, Catalog) Then Return de
        ' Reached when the panel is not accepted, so no item is added.
        Return Nothing
    End Function
    Protected Overrides Function EditItem(item As Endpoint) As Endpoint
        ' The panel edits the item in place and its result is not used.
        PanelApiEndpoint.Show(item, Catalog)
        Return Nothing
    End Function

End Class
End Namespace
