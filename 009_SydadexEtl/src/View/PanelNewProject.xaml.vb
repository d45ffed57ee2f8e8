' Collects what a new ETL project needs: directory, connection, ETL options and whether to copy
' the demo project. When the user accepts, GuardarCambios validates the directory, creates the
' project, assigns the options and saves it. Show returns the chosen directory on acceptance and
' Nothing otherwise.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports System.IO
Imports System.Windows

Namespace Sydadex.Etl.View
  Partial Public Class PanelNewProject
        Inherits PanelBase


    Public Sub New()
      MyBase.New(Literals.NewProject)

      Me.InitializeComponent()

      ' Starts from the default options; clicking the options text block replaces them with the
      ' result of PanelEtlOptions.Show.
      EtlOptions = EtlResources.DefaultEtlOptions

      MyBase.StartSize = New Size(MinWidth, MinHeight)
      MyBase.IsHeightSizable = False
      ' The DataContext is a Clon wrapping this panel, not the panel itself.
      DataContext = New Clon(Me)
    End Sub

    Private Sub OnLoaded() Handles Me.Loaded
      Me.NotifySomePropertiesMightHaveChanged
    End Sub

    Public Shared Function Show() As DirectoryInfo
      Dim panel As New PanelNewProject
      Dim resultado = VentanaBase.MostrarVentana(panel)
      If resultado Then
        Return panel.Directory
      Else
        Return Nothing
      End If
    End Function

    Public Property EtlOptions As IEtlOptions
    Public Property Directory As DirectoryInfo
    Public Property Connection As IDataSource
    Public Property CopyDemoProyect As Boolean
    Public Overrides Function GuardarCambios() As Boolean
      ' Rejects a missing directory, and also a directory for which IsEtlProjectDirectory is true.
      If Me.Directory Is Nothing Then
        UserInteraction.Box(Literals.SelectTheProjectDirectory)
        Return False
      ElseIf Me.Directory.IsEtlProjectDirectory Then
        UserInteraction.BoxError(Literals.CannotCreateNewProjectInSelectedPathBecauseAlreadyContainsProjectOrItIsInsideAnotherProject)
        Return False
      Else
        ' The options are assigned after the project is created, then TrySave runs; its result is
        ' not checked, and the method returns True.
        Dim newProject = Proyecto.CreateProject(Me.Directory, Me.Connection, CopyDemoProyect)
        newProject.EtlConfig.EtlOptions = Me.EtlOptions
        newProject.TrySave
        Return True
      End If
    End Function

    Private Sub TextBlock_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
          EtlOptions = PanelEtlOptions.Show(EtlOptions)
    End Sub
  End Class
End Namespace
