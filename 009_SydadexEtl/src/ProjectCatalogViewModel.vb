' Wraps one catalog file location for display in a list and tracks whether its catalog is loading,
' has been loaded, or failed to deserialize. ReadCatalog clears any earlier result and notifies on
' the application dispatcher. It then deserializes the catalog, stores either the catalog or the
' exception, and notifies again so Icon is re-evaluated. The two-argument constructor takes an
' already loaded catalog without reading.
Imports System.Windows.Media.Imaging
Imports ValmeZo
Imports ValmeZo.Model
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl
Public Class ProjectCatalogViewModel
    Inherits NotifyPropertyChanged

    Public ReadOnly Property Location As FileLocation
    Public ReadOnly Property Catalog As ICommonCatalog
    Public ReadOnly Property DeserializationException As Exception
    Public ReadOnly Property Localizator As String
        Get
            Return Location.Localizator

        End Get
    End Property
    ''' <summary>
    ''' Loading comes first, then a loaded catalog, then a stored error; a location that was never
    ''' read has no icon.
    ''' </summary>
    ReadOnly Property Icon As BitmapImage
        Get
            If IsLoading Then
                Return Recursos.BitmapImage("/Resources/img/loading4.gif")
            ElseIf Catalog IsNot Nothing Then
                Return Recursos.BitmapImage("/Resources/img/16x16/book_open.png")
            ElseIf DeserializationException IsNot Nothing Then
                Return Recursos.BitmapImage("/Resources/img/16x16/error.png")
            Else
                Return Nothing
            End If
        End Get
    End Property

    ReadOnly Property IsReaded As Boolean
    Private Property IsLoading As Boolean

    Sub New(catalogLocation As FileLocation)
        Location = catalogLocation
    End Sub

    Sub New(catalogLocation As FileLocation, catalog As ICommonCatalog)
        Location = catalogLocation
        Me.Catalog = catalog
    End Sub

    Sub ReadCatalog()
        _Catalog = Nothing
        _DeserializationException = Nothing
        IsLoading = True
        ' RaisePropertyChanged(Nothing) is meant to refresh every bound property; the ?. skips the
        ' notification when Current is Nothing.
        SydadexApplication.Current?.Dispatcher.Invoke(Sub()
                                                        RaisePropertyChanged(Nothing)
                                                    End Sub)
        Try
            _Catalog = Location.SydadexDeserialize(Of ICommonCatalog)
            _DeserializationException = Nothing
        Catch ex As Exception
            _DeserializationException = ex
        End Try

        IsLoading = False
        ' This is set even after a failed deserialization, so it marks a finished read attempt,
        ' not a successful one.
        _IsReaded = True

        SydadexApplication.Current?.Dispatcher.Invoke(Sub()
                                                        RaisePropertyChanged(Nothing)
                                                    End Sub)

    End Sub


End Class
End Namespace
