' Reads the tree items of one GitHub repository at a given Sha into a table with one row per item.
' GetTreeItems takes them either from a bare mirror obtained through the engine context, when
' UseMirror is set, or through Octokit. IndividualTable copies each item's name, path, size, blob
' and mode next to the configured owner, repository name and Sha, and reports progress as it goes.
Imports ValmeZo
Imports Sydadex.Sql

<Name("Github$tree_items")>
Public Class GithubTreeItemsCronoView
    Inherits GithubCronoView
    Implements CloudCronoView

    Public Shadows Const ViewName As String = "github.tree_items"
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier
    Public Property UseMirror As Boolean
    Public Property Sha As String
    Public Property Limit As Integer = Integer.MaxValue

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Per-row copy: every setting, including Limit, Sha and UseMirror, comes from the row's column
    ''' of the same name, with the parent's value as the fallback.
    ''' </summary>
    Public Sub New(parent As GithubTreeItemsCronoView, row As DataRow)
        Me.RepositoryOwner = row.GetValueIfExistsColumn(Of String)(NameOf(RepositoryOwner), parent.RepositoryOwner)
        Me.RepositoryName = row.GetValueIfExistsColumn(Of String)(NameOf(RepositoryName), parent.RepositoryName)
        Me.Limit = row.GetValueIfExistsColumn(Of Integer?)(NameOf(Limit), parent.Limit)
        Me.Sha = row.GetValueIfExistsColumn(Of String)(NameOf(Sha), parent.Sha)
        Me.UseMirror = row.GetValueIfExistsColumn(Of Boolean)(NameOf(UseMirror), parent.UseMirror)
        Me.ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), parent.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        Dim cant = 0
        Dim strRepo = $"{Me.RepositoryOwner}/{Me.RepositoryName}"
        Dim result As New List(Of Dictionary(Of String, Object))
        For Each element In Me.GetTreeItems(context.EngineContext)
            result.Add(New Dictionary(Of String, Object) From {
                    {NameOf(GithubCronoView.RepositoryOwner), Me.RepositoryOwner},
                    {NameOf(GithubCronoView.RepositoryName), Me.RepositoryName},
                    {NameOf(Sha), Me.Sha},
                    {NameOf(CronodoroTreeItem.Name), element.Name},
                    {NameOf(CronodoroTreeItem.Path), element.Path},
                    {NameOf(CronodoroTreeItem.Size), element.Size},
                    {NameOf(CronodoroTreeItem.Blob), element.Blob},
                    {NameOf(CronodoroTreeItem.Mode), element.Mode}
                })
            cant += 1
            ' Progress is written after every 50 items and once more at the end. For example, 120
            ' items give messages at 50, 100 and 120, while exactly 100 items give the 100 message
            ' twice.
            If cant Mod 50 = 0 Then
                context.EngineContext?.WriteText(String.Format(Language.Literals.ReadParameterItemsOfParameter, cant, strRepo))
            End If
        Next
        context.EngineContext?.WriteText(String.Format(Language.Literals.ReadParameterItemsOfParameter, cant, strRepo))
        Return result.ToDataTable
    End Function

    Private Function GetTreeItems(context As Common.EngineContext) As IEnumerable(Of CronodoroTreeItem)
        Dim repo = Me.Repository()

        If Me.UseMirror Then
            ' The mirror path gets the bare repository through the engine context and reads the
            ' items at Sha from it, writing no Octokit message.
            Return repo.GetUpdatedBareRepository(context).GetTreeItems(Me.Sha)
        End If
        context?.WriteText(String.Format(ValmeZo.Language.Literals.GettingCommitsOfParameterParenthesesWithOctokit, repo.FullName))
        Return repo.GetTreeItems(Me.Sha)

    End Function

End Class
