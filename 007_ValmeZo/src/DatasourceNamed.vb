' Data source that refers to another configured source by name. Its provider type and dialect are
' read from the source that ActualDatasource resolves. Name and DatasourceName share one value, so
' setting either one changes the reference.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("NAMED CONNECTION", SerializationModes.Json)>
Public Class DatasourceNamed
    Inherits DataSourceBase

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            ' The provider type is read from the resolved source on every access, so it follows
            ' that source.
            Return Cast(Of DataSourceBase)(Me.ActualDatasource).DataProviderType
        End Get
    End Property

    Private _DatasourceName As String
    Public Property DatasourceName As String
        Set(value As String)
            _DatasourceName = value
        End Set
        Get
            Return _DatasourceName
        End Get
    End Property

    ''' <summary>
    ''' The setter body is empty: Dialect always comes from the resolved source, and any assigned
    ''' value is discarded.
    ''' </summary>
    Public Overrides Property Dialect As SqlDialect?
        Get
            Return Me.ActualDatasource.Dialect
        End Get
        Set
        End Set
    End Property

    <JsonIgnore>
    Public Overrides Property Name As String
        Get
            Return DatasourceName
        End Get
        Set
            ' A null or empty name is ignored, so the existing reference is kept.
            If value.IsNotNullOrEmpty Then
                DatasourceName = value
            End If
        End Set
    End Property

    <JsonIgnore>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            Me.ActualConnectionString(Nothing)
            Return Nothing
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return Me.SydadexSerialize
    End Function

End Class
