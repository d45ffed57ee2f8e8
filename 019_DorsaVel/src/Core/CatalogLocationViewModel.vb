Imports System.ComponentModel

''' <summary>
''' A catalog of a list a screen edits: its definition (Name and Localizator, where it is stored, shown by the list).
''' </summary>
Public Class CatalogLocationViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _CatalogDefinition As ICatalogDefinition

    Public Sub New(catalogDefinition As ICatalogDefinition)
        _CatalogDefinition = catalogDefinition
    End Sub

    Public Property CatalogDefinition As ICatalogDefinition
        Get
            Return _CatalogDefinition
        End Get
        Set(value As ICatalogDefinition)
            _CatalogDefinition = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Empty))
        End Set
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _CatalogDefinition?.Name
        End Get
    End Property

    Public ReadOnly Property Localizator As String
        Get
            Return _CatalogDefinition?.Localizator
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return If(Name, Localizator)
    End Function

End Class
