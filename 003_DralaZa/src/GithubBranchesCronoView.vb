Imports ValmeZo
Imports Sydadex.Sql
Imports Sydadex.Sql.CompilerServices
Imports Octokit

''' <summary>
''' CronoView que obtiene las ramas (branches) de un repositorio de GitHub, incluyendo el nombre de la rama, si está protegida y el hash del último commit.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "github.branches".</remarks>
<Name("Github$Branches")>
Public Class GithubBranchesCronoView
    Inherits DataTableWithDataPropertySydadexView
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "github.branches"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Propietario del repositorio.
    ''' </summary>
    Public Property RepositoryOwner As String

    ''' <summary>
    ''' Nombre del repositorio.
    ''' </summary>
    Public Property RepositoryName As String

    Public Property Limit As Integer = Integer.MaxValue

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds a view for one parameter row. Each setting is taken from the row when the row has
    ''' that column, otherwise it is inherited from the parent view.
    ''' </summary>
    Public Sub New(parent As GithubBranchesCronoView, row As DataRow)
        Me.RepositoryOwner = row.GetValueIfExistsColumn("RepositoryOwner", parent.RepositoryOwner)
        Me.RepositoryName = row.GetValueIfExistsColumn("RepositoryName", parent.RepositoryName)
        Me.Limit = row.GetValueIfExistsColumn("Limit", New Integer?(parent.Limit)).Value
        Me.ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    Protected Function GithubToken() As GitHubCredentials
        ' CType throws InvalidCastException if the configured token cannot be converted to
        ' GitHubCredentials.
        Return CType(Config.Common.GitHubToken, GitHubCredentials)
    End Function

    Protected Function Repository() As GithubRepository
        ' A new repository object is created on every call, using the owner and name at the
        ' time of the call.
        Return New GithubRepository(Me.RepositoryOwner, Me.RepositoryName, Me.GithubToken)
    End Function

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        Dim rows As New List(Of Dictionary(Of String, Object))
        Dim Repo = Repository()
        ' One row per branch, with the SHA of the commit that branch points to.
        For Each Branch In Repo.OctoBranches
            rows.Add(New Dictionary(Of String, Object) From {
                                {"RepositoryOwner", Me.RepositoryOwner},
                                {"RepositoryName", Me.RepositoryName},
                                {"Name", Branch.Name},
                                {"Protected", Branch.Protected},
                                {"Commit", Branch.Commit.Sha}
                                })
        Next
        Return rows.ToDataTable
    End Function

End Class
