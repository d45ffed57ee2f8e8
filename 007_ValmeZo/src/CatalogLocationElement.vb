' Turns a catalog location string into a FileLocation by trying, in order, an absolute URI, a
' rooted path, a path under the optional root directory, and finally a metadata search.
Imports Sydadex.Sql

<SDL("CATALOG LOCATION")> _
Public Class CatalogLocationElement
    Implements Sql.IInfoElement


    Public Sub New()
    End Sub

    Public Sub New(root As IDirectoryLocation, location As String)
        Me.RootDirectory = root
        Me.Location = location
    End Sub

    Public Property Location As String
    Private RootDirectory As IDirectoryLocation

    Public ReadOnly Property FileLocation As FileLocation
        Get
            If Location Is Nothing Then
                Return Nothing
            ElseIf Location.IsValidAbsoluteUri Then
                Return Location.ToFileLocation
            ElseIf Location.IsPathRooted Then
                Return Location.ToFileLocation
            ElseIf RootDirectory?.Combine(Location).Exists Then
                Return RootDirectory.Combine(Location)
            Else
                Return Files.FindMetadata(Location)?.ToFileLocation
            End If
        End Get
    End Property

End Class
