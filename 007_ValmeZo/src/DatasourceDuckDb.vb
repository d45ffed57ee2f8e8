' DuckDB data source backed by a single database file; its connection string is just that file
' path. ToString returns the Sydadex serialized form, which leaves out the members marked
' NoSerialize.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Sydadex.Sql
''' <summary>
''' Implements a DuckDB database as a IDataSource
''' </summary>
<SDL("DUCKDB CONNECTION", SerializationModes.Json)>
<Image(Images16.DuckDb, Images32.DuckDb)>
Public Class DatasourceDuckDb
    Inherits DataSourceBase


    Private _DataProviderType As DataProviderType = DataProviderType.DuckDB
    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return _DataProviderType
        End Get
    End Property

    Public Sub New()

        Dialect = SqlDialect.DuckDB

    End Sub

    ''' <summary>
    ''' The file path is the only setting this source needs.
    ''' </summary>
    Private _File As String
    <Required>
    Public Property File As String
        Get
            Return _File
        End Get
        Set(value As String)
            _File = value
        End Set
    End Property

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            Dim strret As New Text.StringBuilder

            ' The path is inserted as given. For example, File "C:\data\x.duckdb" gives "Data
            ' Source=C:\data\x.duckdb;".
            strret.Append($"Data Source={File};".NoTranslate)

            Return strret.ToString

        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.SydadexSerialize
    End Function

End Class
