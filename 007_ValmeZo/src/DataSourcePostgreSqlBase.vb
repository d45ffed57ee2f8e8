' Shared PostgreSQL-protocol settings that BuildConnectionString turns into an Npgsql connection
' string. Credentials are not stored here; subclasses pass them in as arguments. Subclasses may
' also replace the defaults set by the constructor.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Npgsql

Public MustInherit Class DataSourcePostgreSqlBase : Inherits DataSourceBase

    ''' <summary>
    ''' These defaults run before a subclass constructor body, which can reassign them, for example
    ''' to a different port.
    ''' </summary>
    Protected Sub New()

        Port = 5432
        SslMode = SslMode.Prefer

    End Sub

    Private _Host As String
    <Required>
    Public Property Host As String
        Get
            Return _Host
        End Get
        Set(value As String)
            _Host = value
        End Set
    End Property

    Private _Port As Integer
    <Required>
    Public Property Port As Integer
        Get
            Return _Port
        End Get
        Set(value As Integer)
            _Port = value
        End Set
    End Property

    Private _Database As String
    <Required>
    Public Property Database As String
        Get
            Return _Database
        End Get
        Set(value As String)
            _Database = value
        End Set
    End Property

    Private _SslMode As SslMode
    <Required>
    <JsonPropertyOrder(2)>
    Public Property SslMode As SslMode
        Get
            Return _SslMode
        End Get
        Set(value As SslMode)
            _SslMode = value
        End Set
    End Property

    Private _IncludeErrorDetail As Boolean
    <JsonPropertyOrder(2)>
    Public Property IncludeErrorDetail As Boolean
        Get
            Return _IncludeErrorDetail
        End Get
        Set(value As Boolean)
            _IncludeErrorDetail = value
        End Set
    End Property

    ''' <summary>
    ''' Each property is mapped onto NpgsqlConnectionStringBuilder, which handles quoting. With Host
    ''' "db", Port 5432 and Database "app", the result holds entries for db, 5432 and app, plus the
    ''' given user, password and SSL mode.
    ''' </summary>
    Public Function BuildConnectionString(username As String, password As String) As String

        Dim csb As New NpgsqlConnectionStringBuilder With {
            .Host = Host,
            .Port = Port,
            .Database = Database,
            .Username = username,
            .Password = password,
            .SslMode = SslMode
        }
        ' The flag is only set when enabled, so a false value adds no error-detail entry to the
        ' string.
        If IncludeErrorDetail Then
            csb.IncludeErrorDetail = True
        End If

        Return csb.ToString

    End Function

End Class
