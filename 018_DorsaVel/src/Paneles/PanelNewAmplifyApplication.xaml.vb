' Asks for an application name and a branch name, prefilled with the caller's defaults, and
' returns them only if the dialog is accepted. Saving checks the application name before the
' branch name, so only the first missing field is reported. ShowDialog packs the result as a
' key-value pair with the application name as Key and the branch name as Value.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles

    ''' <summary>
    ''' Interaction logic for PanelNewAmplifyApplication.xaml
    ''' </summary>
    Partial Public Class PanelNewAmplifyApplication

        Inherits PanelBase

        Public Property ApplicationName As String
        Public Property BranchName As String

        Private Sub New(ByVal defaultAppName As String, ByVal defaultBranchName As String)
            MyBase.New(ValmeZo.Language.Literals.NewApplication)
            Me.InitializeComponent()
            ' The defaults are assigned before DataContext is set, so the bound fields show them
            ' when the panel opens.
            Me.ApplicationName = defaultAppName
            Me.BranchName = defaultBranchName
            Me.StartSize = New Size(MinWidth, MinHeight)
            Me.IsHeightSizable = False
            Me.DataContext = New Clon(Me)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' Null, empty and whitespace-only values are all rejected.
            If Me.ApplicationName.IsNullOrEmptyOrSpaces Then
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.YouMustSpecifyTheParameter, ValmeZo.Language.Literals.ApplicationName.ToLower))
                Return False
            End If
            If Me.BranchName.IsNullOrEmptyOrSpaces Then
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.YouMustSpecifyTheParameter, ValmeZo.Language.Literals.BranchName.ToLower))
                Return False
            End If
            Return True
        End Function

        Public Shared Function ShowDialog(ByVal defaultAppName As String, ByVal defaultBranchName As String) As PanelResult(Of KeyValuePair(Of String, String))
            Dim panel As New PanelNewAmplifyApplication(defaultAppName, defaultBranchName)
            ' When the dialog is not accepted, the caller gets PanelResult.Cancelled instead of
            ' the entered values.
            Return If(ExtensionesDePanelBase.ShowDialog(panel),
                      New PanelResult(Of KeyValuePair(Of String, String))(New KeyValuePair(Of String, String)(panel.ApplicationName, panel.BranchName), True),
                      PanelResult(Of KeyValuePair(Of String, String)).Cancelled
                      )
        End Function

    End Class

End Namespace
