' Lists the discussions of one GitHub repository as a DataTable, one row per discussion. Settings
' are copied by the row constructor as in the other repository views: row columns override the
' parent's values.
Imports ValmeZo
Imports Sydadex.Sql

<Name("Github$Discussions")>
Public Class GithubDiscussionsSydadexView
  Inherits GithubSydadexView
  Implements CloudSydadexView

  Public Const ViewName = "github.discussions"
  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

  ''' <summary>
  ''' Off by default; when on, each row also gets a Body column.
  ''' </summary>
  Public Property IncludeBody As Boolean = False

  Sub New()
  End Sub

  Sub New(parent As GithubDiscussionsSydadexView, row As DataRow)
    RepositoryOwner = row.GetValueIfExistsColumn(NameOf(RepositoryOwner), parent.RepositoryOwner)
    RepositoryName = row.GetValueIfExistsColumn(NameOf(RepositoryName), parent.RepositoryName)
    IncludeBody = row.GetValueIfExistsColumn(NameOf(IncludeBody), parent.IncludeBody)
    ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
    MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
  End Sub

  Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
    Dim list As New List(Of Dictionary(Of String, Object))

    For Each disc In Repository.GetDiscussions
      list.Add(New Dictionary(Of String, Object) From {
               {"Number", disc.Number},
               {"Id", disc.Id},
               {"CategoryName", disc.Category.Name},
               {"CategoryId", disc.Category.Id},
               {"Title", disc.Title},
               {"CreationDate", disc.CreationDate},
               {"UpdatedDate", disc.UpdatedDate},
               {"IsClosed", disc.IsClosed},
               {"Url", disc.Url}})
      ' list.Last is the dictionary just added, so Body is appended to the current discussion's
      ' row.
      If IncludeBody Then
        list.Last.Add("Body", disc.Body)
      End If
    Next

    Return list.ToDataTable
  End Function

End Class
