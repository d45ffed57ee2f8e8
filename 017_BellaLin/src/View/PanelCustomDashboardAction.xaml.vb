' Provides the dialog that edits a custom dashboard action: its name, description, arguments,
' execution directory and the file to run. The constructor is private, so Show is the way in; it
' builds the panel from an action and returns the result of VentanaBase.MostrarVentana.
' ExecutableFile is read from the action before the view model is set. GuardarCambios checks that
' file and the name before it writes Executable and defers to the base save.
Imports System.IO
Imports ValmeZo
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace BellaLin.View
Public Class PanelCustomDashboardAction
    Inherits PanelBase

    <ModelProperty>
    Public Property Name As String

    <ModelProperty>
    Public Property Description As String

    <ModelProperty>
    Public Property Executable As String

    <ModelProperty>
    Public Property Arguments As String

    <ModelProperty>
    Public Property ExecutionDirectory As DirectoryInfo

    Public Property ExecutableFile As FileInfo

    ''' <summary>
    ''' The window opens at 610 by 280, can be resized in height, and hides the accept icon.
    ''' </summary>
    Private Sub New(action As CustomDashboardAction)
        MyBase.New(CustomAction)
        InitializeComponent()
        Me.ExecutableFile = action.GetExecutableFile
        EstablecerViewModel(action)
        Me.StartSize = New System.Windows.Size(610, 280)
        Me.IsHeightSizable = True
        Me.AcceptIconVisible = False
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' The checks run in order: no file, then a file that is gone, then a blank name. The first
        ' failure shows its message and returns False, so nothing is saved.
        If ExecutableFile Is Nothing Then
            UserInteraction.Box(AFileToExecuteMustBeSelected)
            Return False
        ElseIf Not ExecutableFile.ExistsNow Then
            UserInteraction.Box(FileNotFoundOrNotAccessibleExceptionMessage)
            Return False
        ElseIf Name.IsNullOrEmpty Then
            UserInteraction.Box(TheNameMustBeSpecified)
            Return False
        Else
            ' The bare file name is stored when FindExecutable resolves it, and the full path
            ' otherwise. For example, C:\x\tool.exe is saved as "tool.exe" if that name is found,
            ' else as "C:\x\tool.exe".
            Me.Executable = If(Not ValmeZo.Files.FindExecutable(Me.ExecutableFile.Name) Is Nothing, Me.ExecutableFile.Name, Me.ExecutableFile.FullName)
            Return MyBase.GuardarCambios
        End If
    End Function

    Public Shared Function Show(action As CustomDashboardAction) As Boolean
        Return VentanaBase.MostrarVentana(New PanelCustomDashboardAction(action))
    End Function
End Class
End Namespace
