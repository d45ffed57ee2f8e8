' Directory on a remote Norteren service. Uri is never stored: reading it rebuilds the address
' from Owner, Project and Path, and writing it parses the address back into those parts. Listings
' and path queries are HTTP GETs against project endpoints. Each child location copies only the
' explicitly set authorization header.
Imports ValmeZo.Language
Imports System.IO
Imports Sydadex.Sql
Imports Sydadex.API.Norteren

Public Class NorterenDirectoryLocation
    Implements IDirectoryLocation, INorterenDirectoryLocation

    Public Sub New()

    End Sub

    Public Sub New(norterenProject As NorterenProject)
        ' Goes through the string constructor, so the address is parsed by SetUri like any other.
        Me.New($"{CustomProtocols.norteren}://{norterenProject.Code}/")
    End Sub

    Public Sub New(path As String)
        ' Assigning Uri fills Owner, Project and Path, and an address with too few segments throws
        ' CommonNorterenException.
        Me.Uri = path.ToUri
    End Sub

    Public Property Uri As System.Uri Implements INorterenLocation.Uri
        Get
            Return Me.GetUri
        End Get
        Set(value As System.Uri)
            Me.SetUri(value)
        End Set
    End Property

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            Return Me.Uri.GetDirectoryName
        End Get
    End Property

    Public Sub Create() Implements IDirectoryLocation.Create
        Throw New NotImplementedException
    End Sub

    Public Sub Delete() Implements IDirectoryLocation.Delete
        Throw New NotImplementedException
    End Sub

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        ' The private field is copied rather than the property, so a child with no explicit header
        ' falls back to the token current when it is used.
        Return New NorterenFileLocation(Me.Uri.CombineUrl(filePath).ToString) With {.AuthorizationHeader = _AuthorizationHeader}
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        Return New NorterenDirectoryLocation(Me.Uri.CombineUrl(directoryPath).ToDirectoryUri.ToString) With {.AuthorizationHeader = _AuthorizationHeader}
    End Function

    Public Function GetFiles(pattern As String, mode As SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        ' The response is a list of URLs, each wrapped as a file location; ToList makes the
        ' request once rather than on each enumeration.
        Return Me.GetFilesEndpoint.
            AddQuery("pattern", pattern).
            AddQuery("mode", mode.ToString).
            HttpGet(Of IEnumerable(Of String))(AuthorizationHeader).
            Select(Function(url) New NorterenFileLocation(url) With {
                .AuthorizationHeader = _AuthorizationHeader
            }).ToList
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        Return GetDirectoriesEndpoint.
            HttpGet(Of IEnumerable(Of String))(Me.AuthorizationHeader).
            Select(Function(url) New NorterenDirectoryLocation(url) With {
            .AuthorizationHeader = _AuthorizationHeader
            }).ToList
    End Function

    Public Function Exists() As Boolean Implements IDirectoryLocation.Exists
        Try
            ' Existence is probed by listing subdirectories, and any exception, whether network,
            ' authorization or missing path, reads as False.
            GetDirectories()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ParentDirectory() As IDirectoryLocation Implements IDirectoryLocation.ParentDirectory
        Dim directoryUri = Me.Uri.DirectoryUri
        ' Returns Nothing when the directory URI has at most one path segment.
        Return If(directoryUri.PathSegments.Count <= 1, Nothing, New NorterenDirectoryLocation(directoryUri.ToString) With {.AuthorizationHeader = _AuthorizationHeader})
    End Function

    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        Return GetAllPathsEndpoint.HttpGet(Of IEnumerable(Of String))(AuthorizationHeader)
    End Function

    Public Shared Sub CleanAuthorizationsCache()
        ' A shared call, made with no authorization header and Nothing for the options.
        CleanAuthorizationCacheEndpoint.DownloadString(CType(Nothing, HttpClientOptions))
    End Sub

    Public Property Owner As String Implements INorterenDirectoryLocation.Owner
    Public Property Project As String Implements INorterenDirectoryLocation.Project
    Public Property Path As String Implements INorterenDirectoryLocation.Path

    Public ReadOnly Property GetFilesEndpoint As System.Uri
        Get
            Return Me.NorterenProjectEndpoint("GetFiles")
        End Get
    End Property

    Public ReadOnly Property GetDirectoriesEndpoint As System.Uri
        Get
            Return Me.NorterenProjectEndpoint("GetDirectories")
        End Get
    End Property

    Public ReadOnly Property GetAllPathsEndpoint As System.Uri
        Get
            Return Me.NorterenProjectEndpoint("GetAllPaths")
        End Get
    End Property

    Public Shared ReadOnly Property CleanAuthorizationCacheEndpoint As System.Uri
        Get
            Return Uris.ApiNorterenUri.CombineUrl("CleanCache")
        End Get
    End Property

    Public ReadOnly Property Localizator As String Implements INorterenDirectoryLocation.Localizator, ILocation.Localizator
        Get
            ' The full custom-protocol address, rebuilt from Owner, Project and Path.
            Return Me.Uri.ToString
        End Get
    End Property

    Private _AuthorizationHeader As String
    Public Property AuthorizationHeader As String Implements INorterenLocation.AuthorizationHeader
        Get
            ' An explicitly set header wins; otherwise the current web token's header is used,
            ' which is Nothing when there is no current token.
            Return _AuthorizationHeader.IfIsNull(WebToken.Current?.AuthorizationHeader)
        End Get
        Set(value As String)
            _AuthorizationHeader = value
        End Set
    End Property

End Class
