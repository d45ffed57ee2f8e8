' Abstract base for locations inside a Norteren project. The Uri setter parses an address into
' Owner, Project and Path, and the getter rebuilds it from those three fields. Apart from the
' authorization header, these fields are the only stored state. Subclasses supply Delete, Exists
' and ParentDirectory.
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals

''' <summary>
''' Base for Norteren locations. An address splits into Owner, Project and Path, and FullPath
''' rebuilds it under the norteren custom protocol.
''' </summary>
Public MustInherit Class NorterenLocation
    Implements ILocation
    Public Property Owner As String
    Public Property Project As String
    Public Property Path As String

    Public Property Uri As Uri
        Get
            Return FullPath.ToUri
        End Get
        Set(value As Uri)
            Dim segments = value.PathSegments
            ' An address with fewer than two segments is rejected before its form is checked. Any
            ' other scheme throws NotImplementedException.
            If segments.Count < 2 Then Throw New CommonNorterenException(TheValueEnteredIsNotAValidNorterenAddress)
            If value.IsHttpsNorterenContent Then
                Owner = segments.First
                Project = segments.ElementAt(1)
                segments = segments.Skip(3).ToList
            ElseIf value.HasNorterenProtocol Then
                Owner = value.Host
                Project = segments.First
                segments = segments.Skip(1).ToList
            Else
                Throw New NotImplementedException
            End If
            Path = segments.Join("/")
        End Set
    End Property
    Public ReadOnly Property Localizator As String Implements ILocation.Localizator
        Get
            Return Uri.ToString
        End Get
    End Property
    Public ReadOnly Property FullPath As String
        Get
            Return $"{CustomProtocols.norteren}://{Owner}/{Project}/{Path}"
        End Get
    End Property

    Public ReadOnly Property ProjectId As String
        Get
            Return $"{Owner}/{Project}"
        End Get
    End Property

    Public Function NorterenProjectEndpoint(method As String) As Uri
        ' Joins the NorterenContent base, Owner/Project, the method name and Path in turn. This is
        ' the same layout the https branch of the Uri setter reads, where the segment after the
        ' project is skipped.
        Return Uris.NorterenContent.CombineUrl(ProjectId).CombineUrl(method).CombineUrl(Path)
    End Function
    Public Property AuthorizationHeader As String
        Get
            ' An explicit header wins. Otherwise the current WebToken's header is used, read on
            ' each access.
            Return _AuthorizationHeader.IfIsNull(WebToken.Current?.AuthorizationHeader)
        End Get
        Set(value As String)
            _AuthorizationHeader = value
        End Set
    End Property

    Private _AuthorizationHeader As String

    Public MustOverride Sub Delete() Implements ILocation.Delete
    Public MustOverride Function Exists() As Boolean Implements ILocation.Exists
    Public MustOverride Function ParentDirectory() As IDirectoryLocation Implements ILocation.ParentDirectory

End Class
