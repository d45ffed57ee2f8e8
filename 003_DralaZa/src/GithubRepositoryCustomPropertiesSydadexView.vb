' Lists GitHub custom property values as a DataTable, one row per repository and property. Repos
' picks the single repository named by RepositoryOwner and RepositoryName or, when both are empty,
' every repository from GetAllRepositories. IndividualTable then asks the client for each
' repository's custom properties and logs which repository it is reading.
Imports ValmeZo
Imports Sydadex.Sql
Imports Octokit

<Name("Github$repository_custom_properties")>
Public Class GithubRepositoryCustomPropertiesSydadexView
  Inherits GithubSydadexView
  Implements CloudSydadexView

  Public Const ViewName = "github.repository_custom_properties"
  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

  Public Sub New()
  End Sub

  Sub New(parent As GithubRepositoryCustomPropertiesSydadexView, row As DataRow)
    RepositoryOwner = row.GetValueIfExistsColumn(NameOf(RepositoryOwner), parent.RepositoryOwner)
    RepositoryName = row.GetValueIfExistsColumn(NameOf(RepositoryName), parent.RepositoryName)
    ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
    MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
  End Sub

  Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
    Dim client = GithubToken.OctokitClient()
    Dim list As New List(Of Dictionary(Of String, Object))
    ' The value column's name and content come from reflection on CustomPropertyValue.Value, so
    ' the column is named Value and holds that property's value as an object.
    Dim propertyvalue = GetType(CustomPropertyValue).GetProperty(NameOf(CustomPropertyValue.Value))
    For Each repo In Repos(client)
      context.EngineContext?.WriteText(String.Format(ValmeZo.Language.Literals.TheCustomPropertiesOfParameterAreRead, repo.FullName))
      For Each prop In client.GetCustomProperties(repo)
        list.Add(New Dictionary(Of String, Object) From {
                 {"RepositoryOwner", repo.Owner.Login},
                 {"RepositoryName", repo.Name},
                 {"PropertyName", prop.PropertyName},
                 {propertyvalue.Name, propertyvalue.Get(prop)}})
      Next
    Next

    Return list.ToDataTable
  End Function

  Private Function Repos(client As GitHubClient) As IEnumerable(Of Octokit.Repository)
    ' Repository returns Nothing only when both owner and name are empty, which selects the
    ' all-repositories branch.
    If Me.Repository IsNot Nothing Then Return {Me.Repository.OctokitRepository}
    Return client.GetAllRepositories
  End Function

End Class
