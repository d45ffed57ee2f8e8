' A list control for Common.FileStore items. It carries Project and Credentials dependency
' properties and passes both to PanelFileStore.ShowDialog for creation as well as editing. The
' static constructor installs the shared template and an item template. In that template the image
' is bound to the item itself through ObjectToImageSourceConverter at size 16, with the item's
' Name beside it. Deletion asks for confirmation and then removes the store from Items.
Imports System.Collections.ObjectModel

Namespace Sydadex.Etl.View
Public Class ListViewFileStores
  Inherits Wpf.Controls.ListViewBase(Of Common.FileStore)

  Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(ListViewFileStores))
  Public Property Project As Proyecto
    Get
      Return GetValue(ProjectProperty)
    End Get
    Set(value As Proyecto)
      SetValue(ProjectProperty, value)
    End Set
  End Property

  ''' <summary>
  ''' The credentials collection handed to the dialog; it has no default, so it is Nothing until it
  ''' is bound or set.
  ''' </summary>
  Public Shared ReadOnly CredentialsProperty As DependencyProperty = DependencyProperty.Register("Credentials", GetType(ObservableCollection(Of Common.IVendorCredentials)), GetType(ListViewFileStores))
  Public Property Credentials As ObservableCollection(Of Common.IVendorCredentials)
    Get
      Return GetValue(CredentialsProperty)
    End Get
    Set(value As ObservableCollection(Of Common.IVendorCredentials))
      SetValue(CredentialsProperty, value)
    End Set
  End Property


  Public Overrides ReadOnly Property Caption As String
    Get
      Return Nothing
    End Get
  End Property

  Shared Sub New()
    OverrideTemplate(GetType(ListViewFileStores))

    Dim fe As New FrameworkElementFactory(GetType(Wpf.Controls.ImagenConTexto))

    ' A Binding without a Path binds to the item itself, so the converter receives the whole
    ' FileStore, with 16 passed as its parameter.
    Dim imageSourceBinding As New Data.Binding With {.Converter = Wpf.Converters.ConverterHandlerExtension.GetValueConverter(Of Wpf.Converters.ObjectToImageSourceConverter), .ConverterParameter = 16}
    fe.SetValue(Wpf.Controls.ImagenConTexto.ImageSourceProperty, imageSourceBinding)

    fe.SetValue(Wpf.Controls.ImagenConTexto.ImageSizeProperty, 16.0)
    fe.SetValue(Wpf.Controls.ImagenConTexto.TextProperty, New Data.Binding("Name"))

    Dim dt As New DataTemplate() With {.VisualTree = fe}
    ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewFileStores), New FrameworkPropertyMetadata(dt))
  End Sub

  Protected Overrides Function CreateNewItem() As Common.FileStore
    ' Passing Nothing as the item makes the same dialog serve for creation; whatever it returns
    ' becomes the new item.
    Return PanelFileStore.ShowDialog(Project, Nothing, Credentials)
  End Function

  Protected Overrides Function EditItem(item As Common.FileStore) As Common.FileStore
    ' The dialog gets the existing store and the same project and credentials, and its return
    ' value is the edit result.
    Return PanelFileStore.ShowDialog(Project, item, Credentials)
  End Function

  Public Overrides Sub Delete(item As Common.FileStore)
    ' A Nothing item is skipped before asking, and removal happens only after the user confirms.
    If item IsNot Nothing AndAlso Common.UserInteraction.Question(String.Format(Literals.AskDeleteParameterBetweenQuotes, item.Name)) Then
      Items.Remove(item)
    End If
  End Sub

End Class
End Namespace
