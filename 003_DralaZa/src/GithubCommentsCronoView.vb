Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports Sydadex.Sql.CompilerServices
Imports Octokit

''' <summary>
''' CronoView que obtiene los Comments (comentarios) de un issue específico en un repositorio de GitHub, con la posibilidad de incluir el cuerpo del comentario.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "github.comments".</remarks>
<Name("Github$Comments")>
Public Class GithubCommentsCronoView
    Inherits GithubCronoView
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "github.comments"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Número de Issue/PR del que se debe leer los Comments (comentarios).
    ''' </summary>
    Public Property IssueNumber As Integer

    ''' <summary>
    ''' Incluir el texto del cuerpo en la consulta o sustituirlo por un hash si no se incluye.
    ''' </summary>
    Public Property IncludeBody As Boolean = False

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds a view for one parameter row. Each setting is taken from the row when the row has
    ''' that column, otherwise it is inherited from the parent view.
    ''' </summary>
    Public Sub New(parent As GithubCommentsCronoView, row As DataRow)
        Me.RepositoryOwner = row.GetValueIfExistsColumn("RepositoryOwner", parent.RepositoryOwner)
        Me.RepositoryName = row.GetValueIfExistsColumn("RepositoryName", parent.RepositoryName)
        Me.IssueNumber = row.GetValueIfExistsColumn("IssueNumber", parent.IssueNumber)
        Me.IncludeBody = row.GetValueIfExistsColumn("IncludeBody", parent.IncludeBody)
        Me.ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    ''' <summary>
    ''' Crea la tabla para los parámetros de CronoView que no están vacíos. Si la tabla es nula, se interpreta que todos los IndividualTable es la definitiva.
    ''' </summary>
    ''' <param name="context">Contexto de la ejecución del conjunto de CronoViews.</param>
    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        ' The issue is fetched first so its reported comment total can be shown and its own
        ' number used in the rows.
        Dim issue As Octokit.Issue = Repository().GetIssue(Me.IssueNumber)
        Dim rows As New List(Of Dictionary(Of String, Object))
        Dim path = $"{Me.RepositoryOwner}/{Me.RepositoryName}#{Me.IssueNumber}"
        ' The count shown is the total reported by the issue, written before any comment is
        ' read.
        context.EngineContext?.WriteText(String.Format(Literals.GettingParameterCommentsOfParameterParenthesesWithGraphQl, issue?.Comments, path))
        ' Repository() builds a second repository object here, separate from the one used to
        ' fetch the issue.
        For Each Comment In Repository.GetComments(issue)
            ' IssueNumber is taken from the fetched issue, not from the property. Hashtags are
            ' read from the body even when IncludeBody is false.
            rows.Add(New Dictionary(Of String, Object) From {
                                {"RepositoryOwner", Me.RepositoryOwner},
                                {"RepositoryName", Me.RepositoryName},
                                {"IssueNumber", issue.Number},
                                {"CommentId", Comment.CommentId},
                                {"IssueId", Comment.IssueId},
                                {"Author", Comment.Author},
                                {"Date", Comment.Date},
                                {"CreationDate", Comment.CreationDate},
                                {"UpdatedDate", Comment.UpdatedDate},
                                {"Hashtags", Comment.BodyText.Hashtags.Join(" ")},
                                {"Url", Comment.Url}
                                })
            ' The body column is added only when IncludeBody is set. That setting is the same
            ' for every row of this view, so all rows share one set of keys.
            If Me.IncludeBody Then rows.Last.Add("BodyText", Comment.BodyText)
        Next
        Return rows.ToDataTable
    End Function

End Class
