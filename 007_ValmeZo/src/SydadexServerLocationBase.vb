' Base for locations on a Sydadex server: a relative Path combined with the URL of a
' SydadexServerDrive the location holds. ServerUri reads and writes through that drive. PathUri,
' Uri, Localizator and the name helpers all derive from the combined address. Subclasses supply
' Delete and Exists and may override Uri.
Imports Sydadex.Sql

Public MustInherit Class SydadexServerLocationBase
    Implements ILocation

    <NoSerialize>
    Property ServerUri As Uri
        Get
            ' The getter has no check for a missing drive, so the drive must be set, directly or
            ' through the setter, before reading.
            Return SydadexServerDrive.Url
        End Get
        Set
            ' The first assignment creates the drive; later ones change the existing drive's Url
            ' in place.
            If SydadexServerDrive Is Nothing Then
                SydadexServerDrive = New SydadexServerDrive With {.Url = Value}
            Else
                SydadexServerDrive.Url = Value
            End If
        End Set
    End Property

    Public Property Path As String

    <NoSerialize>
    Public Overridable ReadOnly Property Uri As Uri
        Get
            Return Me.PathUri
        End Get
    End Property

    <NoSerialize>
    Public ReadOnly Property PathUri As Uri
        Get
            Dim servAddr = ServerUri

            ' Nothing propagates from here: with no server URL there is no PathUri, and so no Name
            ' or GetName result.
            Return If(servAddr Is Nothing, Nothing, servAddr.CombineUrl(Path))
        End Get
    End Property
    <NoSerialize>
    Protected ReadOnly Property Name As String
        Get
            Dim pathUrl = PathUri

            Return If(pathUrl Is Nothing, Nothing, pathUrl.GetFilename())
        End Get
    End Property

    <NoSerialize>
    Public ReadOnly Property Localizator As String Implements ILocation.Localizator
        Get
            ' Built from Uri, so it follows any subclass override of it.
            Return Uri?.AbsoluteUri
        End Get
    End Property

    Public Property SydadexServerDrive As SydadexServerDrive

    Public Function ParentDirectory() As IDirectoryLocation Implements ILocation.ParentDirectory
        Dim fullPath As String = Path.EmptyIfNull().TrimStartingSlash().TrimFinalSlash()

        If fullPath.IsNotNullOrEmpty() Then
            Return Nothing
        Else
            Dim items = fullPath.Split("/")

            Return New SydadexServerDirectoryLocation()
        End If
    End Function

    Protected Function GetName() As String
        Dim targetUri = PathUri
        Return If(targetUri Is Nothing, Nothing, targetUri.GetFilename())
    End Function


    Private Function SydadexServer() As SydadexServer
        ' Resolves the server object from ServerUri through CronoServerDeUri.
        Return CronoServerDeUri(ServerUri)
    End Function

    Public MustOverride Sub Delete() Implements ILocation.Delete
    Public MustOverride Function Exists() As Boolean Implements ILocation.Exists
End Class
