Imports System.Windows.Data
Imports System.Windows.Markup
Imports DevExpress.Xpf.Ribbon
Imports DorsaVel.ViewModels

Namespace Paneles

    ''' <summary>
    ''' A gallery of the ways a query's result is shown (its GalleryItem children): a click on one runs Command with the
    ''' item's Key. The items are disabled while SqlViewModel runs. ShowImages asks for the items' images (the items
    ''' carry none here: their captions are shown).
    ''' </summary>
    <ContentProperty("Items")>
    Public Class RenreVoExecutionGalery
        Inherits DevExpress.Xpf.Bars.BarItem

        Public Shared ReadOnly SqlViewModelProperty As DependencyProperty = DependencyProperty.Register(NameOf(SqlViewModel), GetType(RenreVoExecutionViewModel), GetType(RenreVoExecutionGalery))
        Public Shared ReadOnly ShowImagesProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowImages), GetType(Boolean), GetType(RenreVoExecutionGalery))

        Private ReadOnly Panel As New WrapPanel

        Public Sub New()
            Content = Panel
            AddHandler Items.CollectionChanged, Sub() Build()
        End Sub

        Public ReadOnly Property Items As New System.Collections.ObjectModel.ObservableCollection(Of GalleryItem)

        Public Property SqlViewModel As RenreVoExecutionViewModel
            Get
                Return GetValue(SqlViewModelProperty)
            End Get
            Set(value As RenreVoExecutionViewModel)
                SetValue(SqlViewModelProperty, value)
            End Set
        End Property

        Public Property ShowImages As Boolean
            Get
                Return GetValue(ShowImagesProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowImagesProperty, value)
            End Set
        End Property

        Private Sub Build()
            Panel.Children.Clear()
            For Each item In Items
                Dim b As New Button With {.Content = item.Caption, .ToolTip = item.ToolTip, .CommandParameter = item.Key, .Margin = New Thickness(2)}
                b.SetBinding(Button.CommandProperty, New Binding(NameOf(Command)) With {.Source = Me})
                b.SetBinding(IsEnabledProperty, New Binding(NameOf(SqlViewModel) & "." & NameOf(RenreVoExecutionViewModel.IsExecuting)) With {.Source = Me, .Converter = Converters.Converter.Not, .FallbackValue = True})
                Panel.Children.Add(b)
            Next
        End Sub

    End Class

End Namespace
