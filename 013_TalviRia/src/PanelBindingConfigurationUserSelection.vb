' Dialog that lists a binding's user group and lets one user or group be chosen. Show builds the
' panel, opens it with MostrarVentana and returns SelectedUser only when that call returns True.
' Otherwise it returns Nothing. GuardarCambios keeps the dialog from being accepted until
' something is selected.
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Paneles
Imports Sydadex.Sql

Namespace View
Public Class PanelBindingConfigurationUserSelection
Inherits PanelBase

    Sub New(ByVal binding As BindingConfiguration)
        MyBase.New(Literals.UserSelection)

        InitializeComponent()

        ' binding.Properties must not be Nothing here, or this line throws.
        Me.Users = binding.Properties.Users

        EstablecerViewModel(binding)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        If Me.SelectedUser Is Nothing Then
            UserInteraction.Box(Literals.NoUserOrGroupHasBeenSelected)
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function Show(ByVal binding As BindingConfiguration) As IUserBase
        Dim p As New PanelBindingConfigurationUserSelection(binding)

        If VentanaBase.MostrarVentana(p) Then
            Return p.SelectedUser
        Else
            Return Nothing
        End If
    End Function

    Public Property Users As IUserGroup
    Public Property SelectedUser As IUserBase
    ''' <summary>
    ''' Always False, so this selection dialog does not offer editing of the list.
    ''' </summary>
    Public ReadOnly Property AllowEditUsers As Boolean = False
End Class
End Namespace
