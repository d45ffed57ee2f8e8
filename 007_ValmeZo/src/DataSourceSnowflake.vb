' Snowflake connection settings that are turned into a generic key/value connection string on each
' read. Account, user name and password are required. Database, schema and warehouse are optional.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Common
Imports System.Text.Json.Serialization
Imports Sydadex.Sql
<SDL("SNOWFLAKE CONNECTION")>
<Image(Images16.Snowflake, Images32.Snowflake)>
Public Class DataSourceSnowflake
    Inherits DataSourceBase
    ''' <summary>
    ''' The dialect is set here, while the provider type is fixed by the field below.
    ''' </summary>
    Public Sub New()
        Dialect = SqlDialect.Snowflake
    End Sub

    Private _DataProviderType As DataProviderType = DataProviderType.Snowflake
    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return _DataProviderType
        End Get
    End Property

    <JsonIgnore>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            ' DbConnectionStringBuilder keeps the keys in the order added and quotes values that
            ' contain separators. For example, account "acme", user "u" and password "p;x" give
            ' account=acme;user=u;password="p;x". Only Database passes through NullIfEmpty before
            ' it is added.
            Dim csb As New DbConnectionStringBuilder From {
                {"account", Account},
                {"db", Database.NullIfEmpty},
                {"schema", Schema},
                {"warehouse", Warehouse},
                {"user", Username},
                {"password", Password}
            }
            Return csb.ConnectionString
        End Get
    End Property

    Private _Account As String
    <Required>
    Public Property Account As String
        Get
            Return _Account
        End Get
        Set(value As String)
            _Account = value
        End Set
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

    Private _Schema As String
    Public Property [Schema] As String
        Get
            Return _Schema
        End Get
        Set(value As String)
            _Schema = value
        End Set
    End Property

    Private _Warehouse As String
    Public Property Warehouse As String
        Get
            Return _Warehouse
        End Get
        Set(value As String)
            _Warehouse = value
        End Set
    End Property

    Private _Username As String
    <Required>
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
    ''' The password is required and both serializers write it encrypted. ConnectionString still
    ''' carries it in plain form.
    ''' </summary>
    <Required>
    <SerializeEncryptedAttrribute>
    <JsonEncrypted>
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property

End Class
