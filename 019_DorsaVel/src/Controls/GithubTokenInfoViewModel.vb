' Two view models. The first checks a GitHub credential: it builds an Octokit client from the
' token on a background task, asks for the current user, and fills Login, UserName and Scopes or
' ErrorMessage. Status moves from Waiting to Executing and ends at Correct or Error. The second
' wraps a Norteren follower record with its project and reads the follower's fields, tolerating a
' Nothing follower.
Imports ValmeZo.Model
Imports DralaZa

Namespace ViewModels

    ''' <summary>
    ''' What GitHub says of a token (ControlGitHubToken): the user it belongs to and its scopes, read by ReadAll on a worker
    ''' thread; Status is Executing while reading, Correct when GitHub accepted the token, Error otherwise (ErrorMessage).
    ''' </summary>
    Public Class GithubTokenInfoViewModel
        Inherits NotifyPropertyChanged

        Public Sub New(token As GitHubCredentials)
            Me.Token = token
        End Sub

        Public ReadOnly Property Token As GitHubCredentials
        Public Property Status As ExecutionStatus = ExecutionStatus.Waiting
        Public Property Login As String
        Public Property UserName As String
        Public Property Scopes As String
        Public Property ErrorMessage As String

        Public Sub ReadAll()
            Status = ExecutionStatus.Executing
            ' Passing Nothing as the name follows the INotifyPropertyChanged convention that every
            ' property changed, so bindings show Executing before the task starts.
            RaisePropertyChanged(Nothing)
            Task.Run(Sub()
                         Try
                             Dim client = Token.OctokitClient()
                             ' GetAwaiter().GetResult() blocks only the worker thread. A failed
                             ' request throws its own exception, not an AggregateException, so
                             ' ex.Message in the Catch is the API's message.
                             Dim user = client.User.Current().GetAwaiter().GetResult()
                             Login = user.Login
                             UserName = user.Name
                             ' The scopes come from the response info of the call just made. With
                             ' no info the empty list gives an empty string; scopes repo and gist
                             ' give "repo, gist".
                             Scopes = String.Join(", ", If(client.GetLastApiInfo()?.OauthScopes, New List(Of String)))
                             ' Cleared so that a successful read after an earlier failure shows no
                             ' stale error.
                             ErrorMessage = Nothing
                             Status = ExecutionStatus.Correct
                         Catch ex As Exception
                             ErrorMessage = ex.Message
                             Status = ExecutionStatus.Error
                         End Try
                         ' One notification after either branch refreshes all the result
                         ' properties together.
                         RaisePropertyChanged(Nothing)
                     End Sub)
        End Sub

    End Class

End Namespace

Namespace ViewModels

    ''' <summary>A follower of a Norteren project, as listed in the project's properties.</summary>
    Public Class NorterenProjectFollowerViewModel

        Public Sub New(follower As Sydadex.API.Norteren.ProjectData_Followers, project As Sydadex.API.Norteren.ProjectData)
            Me.Follower = follower
            Me.Project = project
        End Sub

        Public ReadOnly Property Follower As Sydadex.API.Norteren.ProjectData_Followers
        Public ReadOnly Property Project As Sydadex.API.Norteren.ProjectData

        Public ReadOnly Property UserID As String
            Get
                ' Each property uses the null-conditional operator, so a Nothing Follower yields
                ' Nothing rather than throwing, and ToString then gives " <> ".
                Return Follower?.Follower
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Follower?.Name
            End Get
        End Property

        Public ReadOnly Property Mail As String
            Get
                Return Follower?.Mail
            End Get
        End Property

        Public ReadOnly Property UserRole As String
            Get
                Return Follower?.UserRole
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return $"{Name} <{Mail}> {UserRole}"
        End Function

    End Class

End Namespace
