' Converts between a Norteren location's Owner, Project and Path and its addresses. SetUri accepts
' either an HTTPS content address or a custom-protocol address. GetFullPath and GetUri rebuild the
' custom-protocol form, and NorterenProjectEndpoint joins the project id, an API method and the
' path onto the content base URL.
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

Friend Module ExtensionesDeNorterenLocation

    <Extension()>
    Public Function GetProjectId(location As INorterenLocation) As String
        Return $"{location.Owner}/{location.Project}"
    End Function

    <Extension()>
    Public Sub SetUri(location As INorterenLocation, value As Uri)
        Dim paths = value.PathSegments
        ' This check runs before either branch, so both forms need at least two path segments.
        If paths.Count < 2 Then Throw New CommonNorterenException(Literals.TheValueEnteredIsNotAValidNorterenAddress)
        If value.IsHttpsNorterenContent Then
            location.Owner = paths.First
            location.Project = paths.ElementAt(1)
            ' Three segments are skipped, so a third segment after owner and project is dropped;
            ' segments a, b, x, c, d give owner a, project b and path "c/d".
            paths = paths.Skip(3).ToList
        ElseIf value.HasNorterenProtocol Then
            ' Here the host is the owner; if the segments are b, c, d, the project is b and the
            ' path is "c/d".
            location.Owner = value.Host
            location.Project = paths.First
            paths = paths.Skip(1).ToList
        Else
            Throw New NotImplementedException
        End If
        location.Path = paths.Join("/")
    End Sub

    <Extension()>
    Public Function GetUri(location As INorterenLocation) As Uri
        Return location.GetFullPath.ToUri
    End Function

    <Extension()>
    Public Function GetFullPath(location As INorterenLocation) As String
        Return $"{CustomProtocols.norteren}://{location.Owner}/{location.Project}/{location.Path}"
    End Function

    <Extension()>
    Public Function NorterenProjectEndpoint(location As INorterenLocation, method As String) As Uri
        Return Uris.NorterenContent.
            CombineUrl(location.GetProjectId).
            CombineUrl(method).
            CombineUrl(location.Path)
    End Function
End Module
