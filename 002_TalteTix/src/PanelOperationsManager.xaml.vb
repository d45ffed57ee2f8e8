Imports System.Collections.ObjectModel
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

''' <summary>
''' The view the operations manager opens with.
''' </summary>
Public Enum PanelOperationsManagerViews
    [Default]
End Enum

''' <summary>
''' The operations manager: the jobs registered in <see cref="JobsConfiguration"/> (a name and an
''' action file), to add, edit, remove and run. Each change is saved to the jobs configuration at once.
''' </summary>
Partial Public Class PanelOperationsManager
    Inherits PanelBase

    Private Sub New(isMainWindow As Boolean, view As PanelOperationsManagerViews)
        MyBase.New(Literals.OperationsManager)
        InitializeComponent()
        CurrentView = view
        ' As the main window it has nothing to accept or cancel: the jobs are saved as they change.
        MostrarBtnAceptar = Not isMainWindow
        MostrarBtnCancelar = Not isMainWindow
        BtnAceptarSoloCierra = True
        CerrarSinPreguntar = True
        StartSize = New Size(700, 450)
        Jobs = New ObservableCollection(Of IRegisteredJob)(JobsConfiguration.RegisteredJobs)
        NewJobCommand = New Comando(Literals.NewJob, Sub() NewJob())
        EditJobCommand = New Comando(Literals.Edit, Sub() EditJob(SelectedJob), Function() SelectedJob?.File IsNot Nothing)
        DeleteJobCommand = New Comando(Literals.Delete, Sub() DeleteJob(SelectedJob), Function() SelectedJob IsNot Nothing)
        ExecuteJobCommand = New Comando(Literals.Execute, Sub() ExecuteJob(SelectedJob), Function() SelectedJob?.File IsNot Nothing)
        AddHandler ListJobs.MouseDoubleClick, Sub() If SelectedJob?.File IsNot Nothing Then ExecuteJob(SelectedJob)
        DataContext = Me
    End Sub

    Public Shared Function Create(isMainWindow As Boolean, view As PanelOperationsManagerViews) As PanelOperationsManager
        Return New PanelOperationsManager(isMainWindow, view)
    End Function

    Public ReadOnly Property CurrentView As PanelOperationsManagerViews
    Public ReadOnly Property Jobs As ObservableCollection(Of IRegisteredJob)
    Public ReadOnly Property NameHeader As String = Literals.Name
    Public ReadOnly Property FileHeader As String = Literals.File
    Public ReadOnly Property NewJobCommand As Comando
    Public ReadOnly Property EditJobCommand As Comando
    Public ReadOnly Property DeleteJobCommand As Comando
    Public ReadOnly Property ExecuteJobCommand As Comando

    Private _SelectedJob As IRegisteredJob
    Public Property SelectedJob As IRegisteredJob
        Get
            Return _SelectedJob
        End Get
        Set(value As IRegisteredJob)
            _SelectedJob = value
            For Each c In {EditJobCommand, DeleteJobCommand, ExecuteJobCommand}
                c.RaiseCanExecuteChanged()
            Next
        End Set
    End Property

    Private Sub SaveJobs()
        JobsConfiguration.RegisteredJobs = Jobs.ToList
    End Sub

    ''' <summary>
    ''' Registers an action file as a job named as the file.
    ''' </summary>
    Private Sub NewJob()
        Dim file = OpenFileDialog.SelectFile(New OpenFileDialogOptions With {.Title = Literals.NewJob})
        If file Is Nothing Then Return
        Dim location = file.ToFileLocation
        Dim job As New RegisteredJob With {.Name = location.NameWithoutExtension, .File = location}
        Jobs.Add(job)
        SaveJobs()
        SelectedJob = job
    End Sub

    ''' <summary>
    ''' The job's action opens in its editor (an export job in its own panel, any other in the object
    ''' editor of its properties, DorsaVel's PanelEditValue) and, when accepted, is written back to its file, keeping its header.
    ''' </summary>
    Private Sub EditJob(job As IRegisteredJob)
        Dim action = job.File.SydadexDeserialize(Of EngineAction)
        Dim accepted As Boolean
        If TypeOf action Is ExportJobAction Then
            accepted = PanelExportJob.Show(action)
        Else
            ' The properties are edited on a copy: the same object back means cancelled.
            Dim edited = PanelEditValue.Show(action.GetType, action, job.Name)
            accepted = edited IsNot action
            action = edited
        End If
        If accepted Then job.File.WriteTextMantainingYaml(action.SydadexSerialize)
    End Sub

    Private Sub DeleteJob(job As IRegisteredJob)
        If UserInteraction.Question(String.Format(Literals.AskDeleteParameterBetweenQuotes, job.Name)) Then
            Jobs.Remove(job)
            SaveJobs()
        End If
    End Sub

    ''' <summary>
    ''' Runs the job's action, with the engine context of its file, in its own window.
    ''' </summary>
    Private Sub ExecuteJob(job As IRegisteredJob)
        Dim action = job.File.SydadexDeserialize(Of EngineAction)
        VentanaBase.MostrarVentanaNoModal(New PanelEjecucion(action, job.File.EngineContext) With {.StartOnLoad = True})
    End Sub

End Class
