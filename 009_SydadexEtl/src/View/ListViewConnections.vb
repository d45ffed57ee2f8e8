' Editable list of named data source connections, each wrapped in a DataSourceViewModel and shown
' with its source's icon and name. Creating and editing both open the data source selection panel,
' configured by PanelDataSourceOptions with the bound Credentials. Only editing preselects the
' current source. Deletion asks for confirmation first and then defers to the base list.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class ListViewConnections
    Inherits ListViewBase(Of DataSourceViewModel)

    Public Shared ReadOnly CredentialsProperty As DependencyProperty = DependencyProperty.Register(NameOf(Credentials), GetType(ObjectModel.ObservableCollection(Of IVendorCredentials)), GetType(ListViewConnections))
    Public Property Credentials As ObjectModel.ObservableCollection(Of IVendorCredentials)
        Get
            Return GetValue(CredentialsProperty)
        End Get
        Set(ByVal value As ObjectModel.ObservableCollection(Of IVendorCredentials))
            SetValue(CredentialsProperty, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Caption As String
        Get
            Return ValmeZo.Language.Literals.ConnectionsColon
        End Get
    End Property

    Shared Sub New()
        OverrideTemplate(GetType(ListViewConnections))
        Dim p16 = New FrameworkElementFactory(GetType(ImagenConTexto))
        p16.SetValue(ImagenConTexto.ImageSourceProperty, New Binding(NameOf(DataSourceViewModel.Icon16)))
        p16.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        p16.SetValue(ImagenConTexto.TextProperty, New Binding(NameOf(DataSourceViewModel.Name)))
        Dim dt16 As New DataTemplate With {.VisualTree = p16}
        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewConnections), New FrameworkPropertyMetadata(dt16))

    End Sub
    Public Sub New()
        ' The base commands keep their behaviour and only get connection-specific captions.
        NewItemCommand.Name = ValmeZo.Language.Literals.NewConnection
        EditCommand.Name = ValmeZo.Language.Literals.EditConnection
    End Sub

    Protected Overrides Function CreateNewItem() As DataSourceViewModel
        Dim ds = PanelDataSource.Select(PanelDataSourceOptions(Nothing))
        ' A Nothing selection is passed on as no item instead of an empty view model.
        If ds Is Nothing Then Return Nothing
        Return New DataSourceViewModel(ds, Items)
    End Function

    Protected Overrides Function EditItem(item As DataSourceViewModel) As DataSourceViewModel
        Dim ds = PanelDataSource.Select(PanelDataSourceOptions(item.DataSource))
        If ds Is Nothing Then Return Nothing
        ' Editing does not change item. A new view model around the chosen source, sharing Items,
        ' is returned instead.
        Return New DataSourceViewModel(ds, Items)

    End Function

    ''' <summary>
    ''' The parameter only sets the panel's default, and Credentials is read from the dependency
    ''' property at call time. DatasourceNamed is removed from the offered types, so that type
    ''' cannot be picked for a connection.
    ''' </summary>
    Private Function PanelDataSourceOptions(defaultVaue As IDataSource) As PanelDataSourceOptions
        Return New PanelDataSourceOptions With {
            .DefaultValue = defaultVaue,
            .Credentials = Credentials,
            .IsNamedDataSource = True,
                .AvailableDataSourceTypes = PanelDataSource.AllDataSourceTypes.ExceptOne(GetType(DatasourceNamed)),
                .ShowAdditionalFunctions = True
            }
    End Function

    Public Overrides Sub Delete(item As DataSourceViewModel)
        ' Confirmation shows the connection name. This list uses MyBase.Delete rather than
        ' removing from Items directly.
        If item IsNot Nothing AndAlso UserInteraction.Question(String.Format(ValmeZo.Language.Literals.AskWantDeleteConnectionParameterBetweenQuotes, item.Name)) Then
            MyBase.Delete(item)
        End If
    End Sub

End Class
End Namespace
