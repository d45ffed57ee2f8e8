' Microsoft Fabric data source that connects through the SQL Server provider with a service
' principal. The client id and secret fill the user and password slots of a connection string that
' is built on each read. Encryption is always on, and the database is optional.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

''' <summary>
''' Implements a microsoft fabric as a IDataSource
''' </summary>
<SDL("FABRIC CONNECTION", SerializationModes.Json)>
<Image(Images16.MicrosoftFabric, Images32.MicrosoftFabric)>
Public Class DatasourceFabric
    Inherits DataSourceBase

    ''' <summary>
    ''' The provider type is SqlServer, while the constructor sets the dialect to Fabric. This means
    ''' the driver and the SQL dialect are chosen independently.
    ''' </summary>
    Private _DataProviderType As DataProviderType = DataProviderType.SqlServer
    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return _DataProviderType
        End Get
    End Property

    Public Sub New()

        Dialect = SqlDialect.Fabric

    End Sub

    Private _Server As String
    <Required>
    Public Property Server As String
        Get
            Return _Server
        End Get
        Set(value As String)
            _Server = value
        End Set
    End Property

    ''' <summary>
    ''' This authentication mode is fixed: the property has no setter and is kept out of JSON, so
    ''' configuration cannot change it.
    ''' </summary>
    Private _Authentication As String = "Active Directory Service Principal"
    <JsonIgnore>
    Public ReadOnly Property Authentication As String
        Get
            Return _Authentication
        End Get
    End Property

    Private _Database As String
    Public Property Database As String
        Get
            Return _Database
        End Get
        Set(value As String)
            _Database = value
        End Set
    End Property

    Private _ClientId As String
    <Required>
    Public Property ClientId As String
        Get
            Return _ClientId
        End Get
        Set(value As String)
            _ClientId = value
        End Set
    End Property

    Private _ClientSecret As String
    <Required>
    <SerializeEncryptedAttrribute>
    <JsonEncrypted>
    Public Property ClientSecret As String
        Get
            Return _ClientSecret
        End Get
        Set(value As String)
            _ClientSecret = value
        End Set
    End Property

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            Dim strret As New Text.StringBuilder

            ' With Server "srv" the string starts "Data Source=srv;Authentication=Active Directory
            ' Service Principal;Encrypt=True;". User Id and Password entries follow. Only the
            ' client id and secret pass through EncodeForConnectionString.
            strret.Append($"Data Source={Server};".NoTranslate)
            strret.Append($"Authentication={Authentication};".NoTranslate)
            strret.Append("Encrypt=True;")
            strret.Append($"User Id={ClientId.EncodeForConnectionString};".NoTranslate)
            strret.Append($"Password={ClientSecret.EncodeForConnectionString};".NoTranslate)
            ' A null or empty Database leaves the Database key out entirely.
            If Not String.IsNullOrEmpty(Database) Then
                strret.Append($"Database={Database};".NoTranslate)
            End If

            Return strret.ToString

        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.SydadexSerialize
    End Function

End Class
