' Shows a Norteren project's properties. The constructor binds the home-list item, fetches the
' project page through a client built from the session token, and copies its name, description,
' access, owner, followers, repository location and latest event into panel properties. When the
' current user owns the project, the full project is also read, so its support URL can be edited
' and written back by GuardarCambios; otherwise saving does nothing and returns True. Computed
' last-event properties prefer the detailed event from the page over the summary event from the
' home item. A failed fetch shows a message and leaves only the values bound from the home item.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports Sydadex.API.Norteren
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.ViewModels
Imports DevExpress.Xpf.Ribbon
Imports System.ComponentModel
Imports System.Text

Namespace Paneles

    Partial Public Class PanelNorterenProjectProperties
        Inherits PanelBase

        <ModelProperty>
        Public Property Id As String

        <ModelProperty>
        Public Property Code As String

        <ModelProperty>
        Public Property Name As String

        <ModelProperty>
        Public Property Description As String

        <ModelProperty>
        Public Property IsPrivate As Boolean

        ''' <summary>
        ''' Computed from IsPrivate, so bindings see a change only when property notifications are
        ''' raised, as the constructor does after loading.
        ''' </summary>
        Public ReadOnly Property AccessString As String
            Get
                Return If(IsPrivate, Literals._Private, Literals._Public)
            End Get
        End Property

        <ModelProperty>
        Public Property Owner As String

        <ModelProperty>
        Public Property IsOwned As Boolean

        <ModelProperty>
        Public Property LastEvent As ProjectData_LastEvents

        Public Property RepositoryLocation As String

        Public Property SupportUrl As String

        Public Property LastEventDetailed As ProjectData_LastEvents

        Public ReadOnly Property LastEventInfo As String
            Get
                Dim sb As New StringBuilder()
                ' The detailed event wins when it was loaded; otherwise the summary event is used,
                ' and if that is Nothing too, each line is just the label followed by a space.
                If LastEventDetailed Is Nothing Then
                    sb.AppendLine(String.Format("{0} {1}", Literals.StartDateColon, LastEvent?.StartDate))
                    sb.AppendLine(String.Format("{0} {1}", Literals.EndDateColon, LastEvent?.EndDate))
                Else
                    sb.AppendLine(String.Format("{0} {1}", Literals.StartDateColon, LastEventDetailed?.StartDate))
                    sb.AppendLine(String.Format("{0} {1}", Literals.EndDateColon, LastEventDetailed?.EndDate))
                End If
                Return sb.ToString().TrimAllWhitespace
            End Get
        End Property

        Public ReadOnly Property LastEventStart As String
            Get
                ' The detailed start date is preferred over the summary one; when both are null
                ' the result is Nothing instead of a formatted local time.
                Dim r As DateTimeOffset? = {LastEventDetailed?.StartDate, LastEvent?.StartDate}.FirstNotNull()
                If Not r.HasValue Then Return Nothing
                Return r.Value.LocalDateTime.ToLocalDateTimeString()
            End Get
        End Property

        Public ReadOnly Property LastEventStatus As String
            Get
                Return {LastEventDetailed?.Status, LastEvent?.Status}.FirstNotNull
            End Get
        End Property

        Public ReadOnly Property LastEventId As String
            Get
                Return {LastEventDetailed?.Id, LastEvent?.Id}.FirstNotNull()
            End Get
        End Property

        Public ReadOnly Property ShowDetailedEvent As Boolean
            Get
                Return LastEventDetailed IsNot Nothing
            End Get
        End Property

        Private ReadOnly _Followers As New ObservableCollection(Of NorterenProjectFollowerViewModel)

        Public ReadOnly Property Followers As ObservableCollection(Of NorterenProjectFollowerViewModel)
            Get
                Return _Followers
            End Get
        End Property

        ''' <summary>
        ''' Project is only read in the constructor for owned projects, so a failed or skipped read
        ''' keeps editing off even when IsOwned is True.
        ''' </summary>
        Public ReadOnly Property AllowEdit As Boolean
            Get
                Return IsOwned AndAlso Project IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property HasRepositoryLocationCredentials As Boolean
            Get
                ' True only when a directory location exists and its provider has stored
                ' credentials: a GitHub token for GitHub or an Amazon profile for Amazon; any
                ' other kind of location gives False.
                Return RepositoryDirectoryLocation IsNot Nothing AndAlso
                    ((RepositoryDirectoryLocation.IsGitHub AndAlso Config.Common.GitHubToken IsNot Nothing) OrElse
                    (RepositoryDirectoryLocation.IsAmazon AndAlso Config.Common.AmazonProfile IsNot Nothing))
            End Get
        End Property

        Private ReadOnly _RepositoryDirectoryLocation As IDirectoryLocation
        Public ReadOnly Property RepositoryDirectoryLocation As IDirectoryLocation
            Get
                Return _RepositoryDirectoryLocation
            End Get
        End Property

        Public Property SelectedView As PanelNorterenProjectPropertiesViews

        Private ReadOnly Project As Project
        Private ReadOnly HomeProject As HomeData_Projects
        Public ReadOnly Property ProjectData As ProjectData
        Public ReadOnly Property Token As WebToken

        Private Sub New(ByVal sessionToken As WebToken, ByVal projectItem As HomeData_Projects)
            MyBase.New(Common.Language.Literals.Project)
            Me.InitializeComponent()
            ' Token is a read-only auto-property, so its backing field is assigned directly.
            _Token = sessionToken
            Me.HomeProject = projectItem
            Me.StartSize = New Size(MyBase.MinWidth, MyBase.MinHeight)
            Me.IsHeightSizable = True
            Me.AcceptIconVisible = False
            EstablecerViewModel(projectItem, False)
            Try
                Dim client = sessionToken.CreateNorterenClient
                Dim pageData = client.GetPageProject(projectItem.Id)
                _ProjectData = pageData
                Me.Name = pageData.Name
                Me.Description = pageData.Description
                Me.IsPrivate = pageData.IsPrivate
                Me.Owner = pageData.Owner
                Me.IsOwned = pageData.IsOwned
                ' A null follower list counts as empty; each follower view model also receives the
                ' whole page data.
                Followers.AddRange(pageData.Followers.EmptyIfNull.Select(Function(f) New NorterenProjectFollowerViewModel(f, pageData)))
                Me.RepositoryLocation = pageData.RepositoryLocation
                ' When this stays Nothing, HasRepositoryLocationCredentials is False.
                _RepositoryDirectoryLocation = RepositoryLocation.TryToDirectoryLocation()
                ' The last entry of LastEvents is taken as the latest event; an empty list gives
                ' Nothing, and the summary event is used instead.
                Me.LastEventDetailed = pageData.LastEvents.LastOrDefault
                ' Only owners read the full project, which later acts as both the edit gate and
                ' the object sent back by GuardarCambios.
                If IsOwned Then
                    Project = client.ReadProject(projectItem.Id)
                    Dim server As String = Project.Server
                    Me.SupportUrl = Project.SupportUrl
                Else
                    Dim server As String = pageData.Server
                    Me.SupportUrl = pageData.SupportUrl
                End If
                ' Raised once after all assignments, so bindings to computed members such as
                ' LastEventInfo, AllowEdit and AccessString re-read.
                Me.NotifySomePropertiesMightHaveChanged()
            Catch ex As Exception
                ' Any failure above leaves the properties set before it in place and Project as
                ' Nothing, so editing stays off.
                Call UserInteraction.Box(Literals.CouldNotGetProjectInformation, ex)
            End Try
        End Sub

        ''' <summary>
        ''' These commands are created with the panel and read HomeProject and LastEventId only when
        ''' they run.
        ''' </summary>
        Public ReadOnly Property OpenProjectUriCommand As New Comando(Sub() HomeProject.OpenProjectUri())
        Public ReadOnly Property OpenCalendarUriCommand As New Comando(Sub() HomeProject.OpenCalendarUri())
        Public ReadOnly Property OpenLastEventCommand As New Comando(Sub() HomeProject.OpenProjectEventUri(LastEventId))
        ''' <summary>
        ''' The can-execute check keeps the command disabled unless SupportUrl converts to a URI, so
        ''' the execute path only sees convertible text.
        ''' </summary>
        Public ReadOnly Property GoToSupportUrlCommand As New Comando(
            Sub() SupportUrl.ToUri.Start(),
            Function() SupportUrl.TryToUri IsNot Nothing)
        Public ReadOnly Property ManageRepositoryAuthorizationsCommand As New Comando(AddressOf ManageRepositoryAuthorizations)

        ''' <summary>
        ''' Builds a group named after the project whose users are the followers, with user ID as
        ''' name and mail as full name, then opens the authorization tree for the repository
        ''' location limited to those users and finally clears the cached Norteren authorizations,
        ''' so later reads see the changes.
        ''' </summary>
        Private Sub ManageRepositoryAuthorizations()
            Dim repositoryGroup As New UserGroup With {.Name = Project.Name}
            repositoryGroup.Users = (From follower In Followers Select New User With {.Name = follower.UserID, .FullName = follower.Mail}).ToList(Of IUserBase)()
            PanelManageDirectoryLocationFullTreeAuthorizations.Show(RepositoryDirectoryLocation, New SpecificUsersAuthorizationsManager(repositoryGroup))
            NorterenDirectoryLocation.CleanAuthorizationsCache()
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            If IsOwned AndAlso Project IsNot Nothing Then
                Try
                    Dim client = Token.CreateNorterenClient
                    ' Only the support URL is copied into the project before it is sent back under
                    ' Id; any exception is shown to the user and blocks the save.
                    Project.SupportUrl = SupportUrl
                    client.UpdateProject(Id, Project)
                    Return True
                Catch ex As Exception
                    Call UserInteraction.Box(ex)
                    Return False
                End Try
            Else
                Return True
            End If
        End Function

        Public Shared Function Show(ByVal token As WebToken, ByVal project As HomeData_Projects) As Boolean
            Return VentanaBase.MostrarVentana(New PanelNorterenProjectProperties(token, project))
        End Function

    End Class

End Namespace
