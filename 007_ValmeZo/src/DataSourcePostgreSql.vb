' Plain PostgreSQL connection that adds a username and password to the host, port, database and
' SSL settings of its base. The connection string is rebuilt from the current values on every
' read, so property changes take effect at once.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Sydadex.Sql
<SDL("POSTGRES CONNECTION")>
<Image(Images16.Postgresql, Images32.Postgresql)>
Public Class DataSourcePostgreSql
    Inherits DataSourcePostgreSqlBase

    ''' <summary>
    ''' The field only ever holds PostgreSql. The property is read-only and kept out of both JSON
    ''' and Sydadex serialization.
    ''' </summary>
    Private _DataProviderType As DataProviderType = DataProviderType.PostgreSql
    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return _DataProviderType
        End Get
    End Property
    Public Sub New()
        Dialect = SqlDialect.PostgreSql
    End Sub

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            Return MyBase.BuildConnectionString(Username, Password)
        End Get
    End Property

    Private _Username As String
    <Required>
    <JsonPropertyOrder(1)>
    Public Property Username As String
        Get
            Return _Username
        End Get
        Set(value As String)
            _Username = value
        End Set
    End Property

    Private _Password As String
    ''' <summary>
    ''' Both serializers write this value encrypted. ConnectionString embeds it and is itself
    ''' excluded from serialization.
    ''' </summary>
    <SerializeEncryptedAttrribute>
    <JsonEncrypted>
    <JsonPropertyOrder(1)>
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property

End Class
