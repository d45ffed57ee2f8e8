' Edits an ApiService in a dialog panel: its name, the location of its catalog file and its
' endpoints. Assigning CatalogLocation reloads Catalog from that file, or clears Catalog when the
' location is Nothing. The endpoints are worked on in a separate collection and copied back to the
' service in GuardarCambios. The Show overload that takes a FileInfo reads the service from a
' file, shows the panel, and writes the service back to the same file only when the dialog is
' accepted.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Sydadex
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Controls
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel.Controls

Namespace RestApi

    Public Class PanelApiService

        ''' <summary>
        ''' This is a backing field, so the property setter can reload Catalog on every assignment.
        ''' </summary>
        Private _CatalogLocation As IFileLocation

        <ModelProperty> Public Property Name As String
        <ModelProperty>
        Public Property CatalogLocation As IFileLocation
            Get
                Return _CatalogLocation
            End Get
            Set(value As IFileLocation)
                _CatalogLocation = value
                If value Is Nothing Then
                    Catalog = Nothing
                Else
                    ' Each assignment deserializes the catalog again, so Catalog follows whichever
                    ' file was chosen last.
                    Catalog = value.TrySydadexDeserialize(Of ICommonCatalog)
                End If
            End Set
        End Property
        Public Property Catalog As ICommonCatalog
        Public ReadOnly Property Endpoints As ObservableCollection(Of Endpoint)

        Private ReadOnly ApiService As ApiService

        Private Sub New(api As ApiService)
            MyBase.New(Literals.JsonApiService)
            ApiService = api
            InitializeComponent()
            ' ObservableCollection raises change notifications, so bound controls update as
            ' endpoints are added or removed. It is filled from SydadexClone of the service's
            ' list, or from an empty list when that list is Nothing.
            _Endpoints = New ObservableCollection(Of Endpoint)(api.Endpoints.EmptyIfNull.SydadexClone)
            StartSize = New Size(500, 500)
            EstablecerViewModel(api, False)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' ToList copies the collection's current contents into the service's Endpoints.
            ApiService.Endpoints = Endpoints.ToList
            Return MyBase.GuardarCambios
        End Function

        Public Shared Function Show(apiService As ApiService) As Boolean
            Return VentanaBase.MostrarVentana(New PanelApiService(apiService))
        End Function

        Public Shared Function Show(file As FileInfo) As Boolean
            Dim api = file.SydadexDeserialize(Of ApiService)
            ' The file is rewritten only when the dialog returns True. Otherwise it is left
            ' untouched and False is returned.
            If Show(api) Then
                file.WriteText(api.SydadexSerialize)
                Return True
            Else
                Return False
            End If
        End Function

    End Class

End Namespace
