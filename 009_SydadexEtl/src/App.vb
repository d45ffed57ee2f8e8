' Keeps the ETL project that is currently open and opens new ones. Assigning Proyecto updates the
' process-wide location and the recent-files list, or clears them when set to Nothing. In every
' case it then tells the bound clone that properties may have changed. AbrirProyecto first tries
' to hand the project file to an instance that is already running. If none takes it, the project
' is read here when nothing is open yet, or in a new process of this executable when something is.
Imports System.IO
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Class App
    Inherits Wpf.Clonado

    Property ProcessName As String
    Property ProcessProgress As Double

    Private _Proyecto As Proyecto

    Public Property Proyecto As Proyecto
        Get
            Return _Proyecto
        End Get
        Set(value As Proyecto)
            ' The field is stored before the side effects so the notification at the end already
            ' sees the new project.
            _Proyecto = value
            If value Is Nothing Then
                SydadexApplication.CloseCurrentApplicationIfOtherOpened()
                ' This is the only place in this class where UserProject is cleared, through its
                ' backing field.
                _UserProject = Nothing
                Instances.Current.Location = Nothing
            ElseIf Not CurrentDomain.IsTesting Then
                Instances.Current.Location = value?.ActualLocation
                Application.UserProperties.RecentFiles.FindRecentFile(value.Carpeta.ToDirectoryLocation, True)
            End If
            DirectCast(Me, IClonado).Clon.NotifySomePropertiesMightHaveChanged()
        End Set
    End Property

    Public Sub AbrirProyecto(projectDirectory As DirectoryInfo)
        Dim file = projectDirectory.EtlProjectFile

        ' When another instance already has this file open, it is activated and this method does
        ' nothing more.
        If Not SydadexApplication.TryActivateExistingInstance(file.ToFileLocation) Then
            If Me.Proyecto Is Nothing Then
                Try
                    ' Reading and verifying happen together inside one long action, so
                    ' VerifyProject's messages come right after a successful read.
                    SydadexApplication.ExecuteLongAction(Sub()
                                                           Me.Proyecto = Proyecto.Read(projectDirectory)
                                                           Me.VerifyProject()
                                                       End Sub, Nothing)
                Catch ex As Exception
                    ' Any read failure is rethrown as a SydadexException with the original message
                    ' in the text and the original exception as inner.
                    Throw New SydadexException(String.Format(Literals.ItWasNotPossibleToOpenTheProjectColonParameter, ex.Message), ex, False)
                End Try
            Else
                ' A second project never replaces the open one; the same executable is launched
                ' with /q and the double-quoted project file path.
                Process.Start(Me.Assembly.ExecutableFile?.FullName, $"/q {file.FullName.EntrecomillaDoble}")
            End If
        End If
    End Sub

    Public Sub VerifyProject()
        If Me.Proyecto Is Nothing Then Exit Sub

        ' The checks come in order: a project with no declaration locations only gets the first
        ' message, and the logger check runs only when locations exist.
        If Me.Proyecto.DeclarationLocations.IsNullOrEmpty Then
            UserInteraction.Box(Literals.NoStrategiesFilesHaveBeenConfiguredInThisProject)

        ElseIf Not Me.Proyecto.HasDbLoggerDeclared Then
            UserInteraction.Box(Literals.TheStrategiesFileDoesNotExist)
        End If
    End Sub

    Public ReadOnly Property UserProject As EtlRecentProject

End Class
End Namespace
