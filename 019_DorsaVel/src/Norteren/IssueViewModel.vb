' Wraps a CronodoroIssue for binding, passing most values straight through while keeping its own
' editable label list. The constructor maps each issue label to the repository label with the same
' Id, so Labels holds the repository's instances. SelectedLabels converts between that list and an
' untyped Object sequence and signals LabelsConcat on change.
Imports ValmeZo.Model
Imports DralaZa
Imports Sydadex.Sql

Namespace Norteren

Public Class IssueViewModel
    Inherits NotifyPropertyChanged

    Private ReadOnly _issue As CronodoroIssue

    Public Sub New(issue As CronodoroIssue)
        Me._issue = issue
        ' Relies on _issue being set on the line above, since AvailableLabels reads
        ' _issue.Repository; an issue label whose Id has no repository match becomes a Nothing
        ' entry.
        Me.Labels = issue.Labels _
            .Select(Function(label)
                        Return AvailableLabels.FirstOrDefault(Function(repoLabel) repoLabel.Id = label.Id)
                    End Function) _
            .ToList()
    End Sub

    Public ReadOnly Property Repository As CronodoroRepo
        Get
            Return _issue.Repository
        End Get
    End Property

    Public ReadOnly Property RepositoryFullName As String
        Get
            Return _issue.RepositoryFullname
        End Get
    End Property

    Public ReadOnly Property Author As String
        Get
            Return _issue.Author
        End Get
    End Property

    Public ReadOnly Property IssueNumber As Integer
        Get
            Return _issue.IssueNumber
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return _issue.Title
        End Get
    End Property

    Public ReadOnly Property Url As Uri
        Get
            Return _issue.Url
        End Get
    End Property

    Public ReadOnly Property CreationDate As Date
        Get
            Return _issue.CreationDate
        End Get
    End Property

    ReadOnly Property UpdatedDate As Date?
        Get
            Return _issue.UpdatedDate
        End Get
    End Property

    ReadOnly Property ClosedDate As Date?
        Get
            Return _issue.ClosedDate
        End Get
    End Property

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return _issue.IsOpen
        End Get
    End Property

    ''' <summary>
    ''' Comments goes through EmptyIfNull before Count, so a missing collection does not reach Count
    ''' directly.
    ''' </summary>
    Public ReadOnly Property CommentsCount As Integer
        Get
            Return _issue.Comments.EmptyIfNull().Count()
        End Get
    End Property

    ReadOnly Property AvailableLabels As IEnumerable(Of CronodoroLabel)
        Get
            Return _issue.Repository.Labels
        End Get
    End Property

    ''' <summary>
    ''' The getter builds a new list on every read. The setter casts each element to CronodoroLabel,
    ''' so a non-label element throws InvalidCastException when ToList runs. Only LabelsConcat is
    ''' signalled, not Labels or SelectedLabels.
    ''' </summary>
    Property SelectedLabels As IEnumerable(Of Object)
        Get
            Return Labels.Cast(Of Object).ToList()
        End Get
        Set(value As IEnumerable(Of Object))
            Me.Labels = value.Cast(Of CronodoroLabel).ToList()
            RaisePropertyChanged(NameOf(LabelsConcat))
        End Set
    End Property

    ''' <summary>
    ''' This auto-property raises no change notice itself; only the SelectedLabels setter notifies.
    ''' </summary>
    Property Labels As IEnumerable(Of CronodoroLabel)

    ReadOnly Property LabelsConcat As String
        Get
            ' Recomputed on every read from the current Labels, with a missing list treated
            ' through EmptyIfNull.
            Return Me.Labels.EmptyIfNull().Select(Function(l) l.Name).JoinSpace()
        End Get
    End Property

End Class

End Namespace
