' Editable list of vendor credentials. Creating and editing are both handed to the credentials
' dialog, whose return value becomes the result. Deleting asks for confirmation first.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Converters
Imports DorsaVel.Paneles
Namespace Sydadex.Etl.View
Public Class ListViewCredentials
    Inherits ListViewBase(Of IVendorCredentials)

    Public Sub New()

    End Sub

    Shared Sub New()
        OverrideTemplate(GetType(ListViewCredentials))
        Dim p16 = New FrameworkElementFactory(GetType(ImagenConTexto))
        ' The binding has no path, so the converter receives the whole credentials object, with 16
        ' as the requested size.
        p16.SetValue(ImagenConTexto.ImageSourceProperty, New Binding() With {.Converter = GetValueConverter(Of ObjectToImageSourceConverter), .ConverterParameter = 16})
        p16.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        p16.SetValue(ImagenConTexto.TextProperty, New Binding(NameOf(IVendorCredentials.Name)))
        Dim dt16 As New DataTemplate With {.VisualTree = p16}
        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewCredentials), New FrameworkPropertyMetadata(dt16))

    End Sub

    Public Overrides ReadOnly Property Caption As String
        Get
            Return Nothing
        End Get
    End Property

    Protected Overrides Function CreateNewItem() As IVendorCredentials
        Return PanelVendorCredentials.ShowDialog()
    End Function

    Protected Overrides Function EditItem(item As IVendorCredentials) As IVendorCredentials
        ' Whatever the dialog returns is passed back, including Nothing, so the item is not
        ' assumed to be edited in place.
        Return PanelVendorCredentials.ShowDialog(item)

    End Function

    Public Overrides Sub Delete(item As IVendorCredentials)
        ' A Nothing item or a refused confirmation leaves Items unchanged.
        If item IsNot Nothing AndAlso UserInteraction.Question(String.Format(ValmeZo.Language.Literals.AskDeleteParameterBetweenQuotes, item.Name)) Then
            Items.Remove(item)
        End If
    End Sub

End Class
End Namespace
