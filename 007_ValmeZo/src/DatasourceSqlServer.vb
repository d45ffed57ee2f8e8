Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

''' <summary>
''' Implements Microsoft SQL Server as a IDataSource
''' </summary>
' SerializationPriority: Sydadex.Sql keeps a shorter DatasourceSqlServer under the same SDL name; this one, which DataProvider.Create
' and the bulk loads take, is the one a SQL SERVER CONNECTION is read as.
<SDL("SQL SERVER CONNECTION", SerializationModes.Json)>
<SerializationPriority(SerializationPriorities.High)>
<Image(Images16.SqlServer, Images32.SqlServer)>
Public Class DatasourceSqlServer
    Inherits DataSourceBase

    ''' <summary>
    ''' The same 5-second connect timeout applies with and without a login.
    ''' </summary>
    Public Const ConnectTimeoutSeconds As Integer = 5

    Private _DataProviderType As DataProviderType = DataProviderType.SqlServer

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return _DataProviderType
        End Get
    End Property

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
    ''' Database name to use in connection
    ''' </summary>
    Public Property DatabaseName As String

    ''' <summary>
    ''' If no credentials should be used
    ''' </summary>
    <JsonIgnore>
    <NoSerialize>
    Public ReadOnly Property IntegratedSecurity As Boolean
        Get
            ' Not stored; it is derived from Username. Only Nothing means integrated security, so
            ' an empty Username still sends a login.
            Return Username Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Database user name
    ''' </summary>
    Public Property Username As String

    ''' <summary>
    ''' Password of <see cref="Username"/>
    ''' </summary>
    <SerializeEncryptedAttrribute>
    <JsonEncrypted>
    Public Property Password As String

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            ' Password is ignored when Username is Nothing.
            If Username Is Nothing Then
                Return SqlConnectionStringBuilder.GetConnection(Server, DatabaseName, ConnectTimeoutSeconds)
            Else
                Return SqlConnectionStringBuilder.GetConnection(Server, DatabaseName, Username, Password, ConnectTimeoutSeconds)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the serialized settings, not a display name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.SydadexSerialize
    End Function
End Class
