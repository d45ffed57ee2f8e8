' Dialog panel that commits a dedication message to a repository chosen among those that
' CronodoroDb reports as having a tasks branch. Show builds the panel and opens it through
' VentanaBase.MostrarVentana. On save, GuardarCambios validates the input, commits, optionally
' opens the commit URL and then fetches the repository.
Imports DralaZa
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace Norteren
Public Class PanelNewDedication
    Inherits PanelBase
    ''' <summary>
    ''' Queries the database again on every read, so it always reflects the current repositories.
    ''' </summary>
    Public ReadOnly Property Repositories As IEnumerable(Of CronodoroRepo)
        Get
            Return Database.RepositoriesWithTasksBranch
        End Get
    End Property

    Public Property SelectedRepository As CronodoroRepo
    Public Property Message As String
    Public Property OpenImputationAfterCreate As Boolean
    Private ReadOnly Database As CronodoroDb
    Private Sub New(db As CronodoroDb, selectedRepo As CronodoroRepo)
        MyBase.New(NewDedication)
        InitializeComponent()
        ' Database must be assigned before Repositories is read in the selection below.
        Database = db
        ' A preselected repository is kept only if it is still in the list; otherwise the first
        ' one is used, or Nothing when the list is empty.
        If selectedRepo IsNot Nothing AndAlso Repositories.Contains(selectedRepo) Then
            SelectedRepository = selectedRepo
        Else
            SelectedRepository = Repositories.FirstOrDefault
        End If
        StartSize = New Size(685, 345)
        DataContext = New Clon(Me)
        AcceptIconVisible = False
    End Sub
    ''' <summary>
    ''' Returns True only after a commit; a missing repository or a blank message shows a message
    ''' and returns False.
    ''' </summary>
    Public Overrides Function GuardarCambios() As Boolean
        If SelectedRepository Is Nothing Then
            UserInteraction.Box(String.Format(ParameterNotDefined, NameOf(SelectedRepository)))
        ElseIf Message.IsNullOrEmptyOrSpaces Then
            UserInteraction.Box(TheDedicationMustBeWritten)
        Else
            Dim sha As String = SelectedRepository.CommitDedication(Message)
            If OpenImputationAfterCreate Then SelectedRepository.GetCommitUrl(sha).Start
            SelectedRepository.FullFetch()
            Return True
        End If
        Return False
    End Function
    Public Shared Function Show(db As CronodoroDb, selectedRepo As CronodoroRepo) As Boolean
        Return VentanaBase.MostrarVentana(New PanelNewDedication(db, selectedRepo))
    End Function
End Class
End Namespace
