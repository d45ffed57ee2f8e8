' Editable list of API search parameters, shown with a message icon and their names. They are
' edited in a dialog that also receives the current list.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Controls
Namespace Sydadex.Etl.View
Public Class ListViewApiSearchParameter
    Inherits ListViewBase(Of ApiSearchParameter)
    Public Sub New()

    End Sub
    Shared Sub New()
        OverrideTemplate(GetType(ListViewApiSearchParameter))
        Dim p16 = New FrameworkElementFactory(GetType(ImagenConTexto))
        p16.SetValue(ImagenConTexto.ImageSourceProperty, Recursos.BitmapImage("Resources/img/16x16/message.png"))
        p16.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        p16.SetValue(ImagenConTexto.TextProperty, New Binding(NameOf(ApiSearchParameter.Name)))
        Dim dt16 As New DataTemplate With {.VisualTree = p16}
        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewApiSearchParameter), New FrameworkPropertyMetadata(dt16))
    End Sub

    Public Overrides ReadOnly Property Caption As String
        Get
            Return Nothing
        End Get
    End Property

    Protected Overrides Function CreateNewItem() As ApiSearchParameter
        Dim a As New ApiSearchParameter()
        ' Creating runs the same dialog as editing, on a fresh parameter, so a declined dialog
        ' returns Nothing and nothing is created.
        Return EditItem(a)
    End Function

    Protected Overrides Function EditItem(item As ApiSearchParameter) As ApiSearchParameter
        ' The same instance is returned, so accepted changes are the ones the dialog made on item
        ' itself.
        If PanelApiSearchParameter.ShowDialog(item, Items) Then
            Return item
        End If
        Return Nothing

    End Function

    Public Overrides Sub Delete(item As ApiSearchParameter)
        ' Asks for confirmation with the parameter's name, then removes it from Items directly. A
        ' Nothing item or a refusal leaves the list unchanged.
        If item IsNot Nothing AndAlso UserInteraction.Question(String.Format(ValmeZo.Language.Literals.AskDeleteParameterBetweenQuotes, item.Name)) Then
            Items.Remove(item)
        End If
    End Sub

End Class
End Namespace
