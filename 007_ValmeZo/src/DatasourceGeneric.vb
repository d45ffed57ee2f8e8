' Describes a database connection given as a raw connection string, and works out the provider
' from the text of that string. The connection string is used unchanged as the effective
' connection string. Information-schema metadata is off by default.
Imports Sydadex.Sql
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization

' SerializationPriority: Sydadex.Sql keeps a shorter DatasourceGeneric under the same SDL name (its generic objects);
' this one, which DataProvider.Create takes, is the one a GENERIC CONNECTION is read as.
<SDL("GENERIC CONNECTION")>
<SerializationPriority(SerializationPriorities.High)>
<Image(Images16.Database, Images32.Database)>
Public Class DatasourceGeneric
    Inherits DataSourceBase

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Dim str = Me.ConnectionString
            ' The first test is case-sensitive. "Data Source=srv;Initial Catalog=db" gives
            ' SqlServer, "DSN=x;Data Source=y" gives ODBC, and a string containing both "OLEDB"
            ' and "Provider" gives OLEDB.
            If str.Contains("OLEDB") AndAlso str.Contains("Provider") Then
                Return Common.DataProviderType.OLEDB
            ElseIf str.ToUpper.Contains("DATA SOURCE=") AndAlso Not str.ToUpper.Contains("DSN=") Then
                Return Common.DataProviderType.SqlServer
            Else
                Return Common.DataProviderType.ODBC
            End If
        End Get
    End Property

    Public Sub New()
        UseInformationSchemaMetadata = False
    End Sub

    <Required>
    Public Shadows Property ConnectionString As String

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property GetConnectionString As String
        Get
            Return ConnectionString
        End Get
    End Property

    <Required>
    Public Property UseInformationSchemaMetadata As Boolean

    <Required>
    Public Overrides Property Dialect As SqlDialect?
        Get
            Return MyBase.Dialect
        End Get
        Set(ByVal value As SqlDialect?)
            MyBase.Dialect = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' The string form is the object's own serialized text.
        Return Me.SydadexSerialize
    End Function

End Class
