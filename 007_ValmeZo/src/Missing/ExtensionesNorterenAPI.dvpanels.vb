Imports Sydadex.API.Norteren

Partial Public Module ExtensionesNorterenAPI
    ' A project entry of the home page opens the pages of its project: the same pages as the
    ' NorterenProject of the same Code (DorsaVel PanelNorterenProjectProperties).

    Private Function AsNorterenProject(project As HomeData_Projects) As NorterenProject
        Return New NorterenProject With {.Code = project.Code, .Name = project.Name, .Description = project.Description,
            .Owner = project.Owner, .OwnerId = project.OwnerId, .IsOwned = project.IsOwned, .RepositoryLocation = project.RepositoryLocation}
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub OpenProjectUri(project As HomeData_Projects)
        AsNorterenProject(project).OpenProjectUri()
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub OpenCalendarUri(project As HomeData_Projects)
        AsNorterenProject(project).OpenCalendarUri()
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub OpenProjectEventUri(project As HomeData_Projects, eventId As String)
        AsNorterenProject(project).OpenProjectEventUri(eventId)
    End Sub
End Module
