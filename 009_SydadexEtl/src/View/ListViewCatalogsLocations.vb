' Lists project catalog locations as view models, each shown as its Icon beside its Localizator
' through an item template built in code. New entries come from a catalog selection dialog, and
' EditItem returns Nothing for every item. Deletion asks the user for confirmation before removing
' the item. Each item carries a show-error command and a delete command.
Imports System.Windows
Imports Sydadex.Caches.Reports
Imports ValmeZo
Imports Sydadex.Configuration
Imports Sydadex.Etl
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Reports

Namespace Sydadex.Etl.View


Public Class ListViewCatalogsLocations
    Inherits Wpf.Controls.ListViewBase(Of ProjectCatalogViewModel)

    Public Overrides ReadOnly Property Caption As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The shared constructor replaces this type's item template once, binding the image to Icon at
    ''' size 16 and the text to Localizator on each item.
    ''' </summary>
    Shared Sub New()
        OverrideTemplate(GetType(ListViewCatalogsLocations))
        Dim tree = New FrameworkElementFactory(GetType(Wpf.Controls.ImagenConTexto))
        tree.SetValue(Wpf.Controls.ImagenConTexto.ImageSourceProperty, New System.Windows.Data.Binding(NameOf(ProjectCatalogViewModel.Icon)))
        tree.SetValue(Wpf.Controls.ImagenConTexto.ImageSizeProperty, 16.0)
        tree.SetValue(Wpf.Controls.ImagenConTexto.TextProperty, New System.Windows.Data.Binding(NameOf(ProjectCatalogViewModel.Localizator)))
        Dim data = New DataTemplate With {.VisualTree = tree}
        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewCatalogsLocations), New FrameworkPropertyMetadata(data))
    End Sub

    Public Overrides ReadOnly Property ButtonNewCaption As String
        Get
            Return Common.Language.Literals.NewCatalog
        End Get
    End Property
    Public Sub New()
        ItemCommands = {ShowErrorCommand, DeleteCommand}
    End Sub

    ''' <summary>
    ''' The command is only executable for items holding a DeserializationException, and
    ''' BindVisibility is set on it; running it shows the exception's full message in a text panel.
    ''' </summary>
    Private _ShowErrorCommand As New Comando(Common.Language.Literals.ShowError,
                               Sub(vm As ProjectCatalogViewModel) PanelTexto.Show(vm.DeserializationException.FullMessage, True),
                               Function(vm As ProjectCatalogViewModel) vm?.DeserializationException IsNot Nothing) With {.BindVisibility = True}

    Public ReadOnly Property ShowErrorCommand As Comando
        Get
            Return _ShowErrorCommand
        End Get
    End Property


    Protected Overrides Function CreateNewItem() As ProjectCatalogViewModel
        Dim panelBuscarLocation = New PanelSeleccionCatalogo()
        ' A cancelled dialog gives Nothing instead of a view model.
        If panelBuscarLocation.ShowDialog Then
            Return New ProjectCatalogViewModel(panelBuscarLocation.SelectedCatalogLocation, panelBuscarLocation.Catalog)
        Else
            Return Nothing
        End If

    End Function

    Protected Overrides Function EditItem(item As ProjectCatalogViewModel) As ProjectCatalogViewModel
        Return Nothing

    End Function

    Public Overrides Sub Delete(vm As ProjectCatalogViewModel)
        ' A Nothing item is ignored; otherwise it is removed only after the user confirms a prompt
        ' naming its Localizator.
        If vm Is Nothing Then Return
        If UserInteraction.Question(String.Format(Common.Language.Literals.AskDeleteParameterBetweenQuotes, vm.Localizator)) Then
            Items.Remove(vm)

        End If
    End Sub


End Class
End Namespace
