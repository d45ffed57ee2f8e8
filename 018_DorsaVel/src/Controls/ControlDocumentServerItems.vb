Imports System.Windows.Controls
Imports ValmeZo

Namespace Controls

''' <summary>
''' The catalogs of a document server (<see cref="Server"/>), to pick one: the selected item is an
''' <see cref="ICatalogDefinition"/>.
''' </summary>
Public Class ControlDocumentServerItems
    Inherits ListBox

    Public Shared ReadOnly ServerProperty As DependencyProperty = DependencyProperty.Register(NameOf(Server), GetType(DocumentServer), GetType(ControlDocumentServerItems),
        New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, ControlDocumentServerItems).ItemsSource = DirectCast(e.NewValue, DocumentServer)?.Catalogs?.AllCatalogs.ToList))

    Public Property Server As DocumentServer
        Get
            Return GetValue(ServerProperty)
        End Get
        Set(value As DocumentServer)
            SetValue(ServerProperty, value)
        End Set
    End Property

    Public Sub New()
        DisplayMemberPath = NameOf(ICatalogDefinition.Localizator)
    End Sub

End Class

End Namespace
