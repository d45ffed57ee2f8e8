Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("DATABRICKS CONNECTION")>
<Image(Images16.Databricks, Images32.Databricks)>
Public Class DatasourceDatabricks
    Inherits DataSourceBase

    ''' <summary>
    ''' Goes through the generic ODBC provider, while Dialect selects the Databricks SQL.
    ''' </summary>
    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType = Common.DataProviderType.ODBC

    Sub New()
        Dialect = SqlDialect.Databricks
    End Sub

    ''' <summary>
    ''' Server hostname, e.g. "adb-1234567890123456.78.azuredatabricks.net".
    ''' Do NOT include "https://" nor a trailing slash.
    ''' </summary>
    <Required()>
    Public Property Host As String

    ''' <summary>
    ''' HTTP path of the SQL warehouse or cluster, e.g.
    ''' "/sql/1.0/warehouses/abc123def456" (warehouse) or
    ''' "/sql/protocolv1/o/1234567890123456/0123-456789-abc123" (cluster).
    ''' </summary>
    <Required()>
    Public Property HttpPath As String

    ''' <summary>Unity Catalog to scope the connection. Optional.</summary>
    Public Property Catalog As String

    ''' <summary>
    ''' Unity Catalog Volume path used for LOAD DATA INTO statements
    ''' (bulk file-based load). Must start with "/Volumes/".
    ''' Example: "/Volumes/main/default/staging"
    ''' </summary>
    Public Property StagingVolume As String

    ''' <summary>Returns True when <paramref name="host"/> contains no URL scheme.</summary>
    Public Shared Function IsValidHost(host As String) As Boolean
        ' plain hostname only: no scheme, no spaces, no slashes, no colons
        Return Not EmptyIfNull(host).ContainsAny("/: ")
    End Function

    ''' <summary>Returns True when <paramref name="path"/> starts with "/Volumes/".</summary>
    Public Shared Function IsValidStagingVolume(path As String) As Boolean
        ' An empty path means no staging volume and counts as valid. CreateStagingVolumeSql
        ' still rejects it.
        If path.IsNullOrEmpty() Then Return True
        ' A "//" is rejected because RemoveEmptyEntries would otherwise hide an empty segment.
        If Not path.StartsWith("/") OrElse path.Contains("//") Then Return False
        Dim parts = path.Split("/"c, StringSplitOptions.RemoveEmptyEntries)
        ' Needs Volumes, catalog, schema and volume. For example,
        ' "/Volumes/main/default/staging" gives four parts, and deeper folders are allowed.
        Return parts.Length >= 4 AndAlso
            parts(0) = "Volumes"
    End Function

    Public Shared Function CreateStagingVolumeSql(path As String) As String
        If path.IsNullOrEmpty() OrElse Not IsValidStagingVolume(path) Then Throw New SydadexException(Language.Literals.TheStagingVolumeIsInvalid)

        ' Keeps catalog, schema and volume. For example, "/Volumes/main/default/staging/in"
        ' becomes main.default.staging.
        Dim volumeName = path.
            Split("/"c, StringSplitOptions.RemoveEmptyEntries).
            Skip(1).
            Take(3).
            Join(".").
            ToIdentifier().
            TableNameForDialect(SqlDialect.Databricks)

        Return $"CREATE VOLUME IF NOT EXISTS {volumeName}".NoTranslate
    End Function

    ''' <summary>
    ''' Stored encrypted in JSON, but sent as plain text as PWD in the connection string.
    ''' </summary>
    <Required()>
    <JsonEncrypted>
    <SerializeEncryptedAttrribute>
    Public Property Token As String

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            Dim sb As New StringBuilder()
            ' "Driver=Databricks ODBC Driver;" is required on Windows (registered DSN-less driver).
            sb.Append("Driver=Databricks ODBC Driver;")
            ' Values are appended without escaping, so Host, HttpPath, Token and Catalog must
            ' not contain ';'.
            sb.Append($"Host={Host};".NoTranslate)
            ' Always HTTPS on the fixed port, together with SSL=1 below.
            sb.Append("Port=443;")
            sb.Append($"HTTPPath={HttpPath};".NoTranslate)
            sb.Append("SSL=1;")
            sb.Append("AuthMech=3;")         ' 3 = Username / Password (credentials via UID + PWD)
            sb.Append("ThriftTransport=2;")  ' 2 = HTTP transport (required for warehouse connections)
            sb.Append("UID=token;")          ' literal "token" signals PAT-based auth
            sb.Append($"PWD={Token};".NoTranslate)
            ' When Catalog is empty, no Catalog key is sent at all.
            If Not String.IsNullOrEmpty(Catalog) Then
                sb.Append($"Catalog={Catalog};".NoTranslate)
            End If
            Return sb.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Returns the serialized object rather than a display name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.SydadexSerialize()
    End Function

End Class
