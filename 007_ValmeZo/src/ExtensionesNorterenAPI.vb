' Builds Norteren URLs for a project from its code and opens them with Start; the calendar and
' event URLs are built on top of the project URL.
Imports Sydadex.API.Norteren
Imports Sydadex.Sql

Public Module ExtensionesNorterenAPI
    <Runtime.CompilerServices.Extension>
    Public Function ProjectUri(project As NorterenProject) As Uri
        ' The project page is the Norteren base URI plus the project code.
        Return CombineUrl(Uris.Norteren, $"{project.Code}")

    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub OpenProjectUri(project As NorterenProject)
        ProjectUri(project).Start()

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub OpenCalendarUri(project As NorterenProject)
        CombineUrl(project.ProjectUri, "calendar").Start()

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub OpenProjectEventUri(project As NorterenProject, eventId As String)
        ' For eventId "42", the part appended to the project URL is "event/42".
        CombineUrl(project.ProjectUri, $"event/{eventId}".NoTranslate).Start()

    End Sub
End Module
