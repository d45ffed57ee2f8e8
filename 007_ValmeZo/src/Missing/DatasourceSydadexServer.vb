' Plain stand-in for the data source of the product's own report server (not rebuilt here): it only
' names the server by its address; the server's description is read from that address (CronoServerDeUri).
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Class DatasourceSydadexServer
    Implements IDataSource

    Public Property Name As String Implements IDataSource.Name
    Public Property Dialect As SqlDialect? Implements IDataSource.Dialect
    Public Property Address As Uri

    Public ReadOnly Property ConnectionString As String Implements IDataSource.ConnectionString
        Get
            Return Me.Address?.ToString
        End Get
    End Property
End Class

Public Module ExtensionesDeDatasourceSydadexServer
    ''' <summary>
    ''' The report server a data source points at; Nothing for any other data source.
    ''' </summary>
    <Extension>
    Public Function GetSydadexServer(ds As IDataSource) As SydadexServer
        Dim server = TryCast(ds, DatasourceSydadexServer)
        If server Is Nothing OrElse server.Address Is Nothing Then Return Nothing
        Return CronoServerDeUri(server.Address)
    End Function
End Module
