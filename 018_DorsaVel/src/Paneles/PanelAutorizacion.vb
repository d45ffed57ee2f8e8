' Dialog panel that edits an authorization's user or group name and its access type, with the
' given IAuthorization bound as the view model through EstablecerViewModel. The user name is
' picked through the injected user manager by SelectionCommand, which writes the choice into the
' panel and asks the bound clone to refresh. Saving is refused with a message until both a name
' and a non-default access type are present, and only then passes to the base save. Show builds
' the panel and returns the dialog result.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Paneles

    Public Class PanelAutorizacion
        Inherits PanelBase

        ''' <summary>
        ''' Read-only dependency property: only code holding this private key, meaning this class,
        ''' can set the command, while bindings and templates read it through the public
        ''' SelectionCommandProperty.
        ''' </summary>
        Private Shared ReadOnly SelectionCommandPropertyKey As DependencyPropertyKey = _
            DependencyProperty.RegisterReadOnly( _
                "SelectionCommand", _
                GetType(ICommand), _
                GetType(PanelAutorizacion), _
                New FrameworkPropertyMetadata())

        Public Shared ReadOnly SelectionCommandProperty As DependencyProperty = _
            PanelAutorizacion.SelectionCommandPropertyKey.DependencyProperty

        Public Property SelectionCommand As ICommand
            Get
                Return DirectCast(GetValue(PanelAutorizacion.SelectionCommandProperty), ICommand)
            End Get
            Protected Set(value As ICommand)
                SetValue(PanelAutorizacion.SelectionCommandPropertyKey, value)
            End Set
        End Property

        <ModelProperty>
        Public Property Access As AccessType
        <ModelProperty>
        Public Property UserName As String

        Private ReadOnly Authorization As IAuthorization
        Private ReadOnly UserAuthorizationsManager As IUserAuthorizationsManager

        Protected Sub New(ByVal auth As IAuthorization, ByVal userManager As IUserAuthorizationsManager)
            MyBase.New(Literals.Authorization)
            ' The template binds to this command to open user selection; the protected setter
            ' keeps outside code from replacing it.
            Me.SelectionCommand = New Comando(AddressOf SeleccionarUsuario)
            Authorization = auth
            UserAuthorizationsManager = userManager
            ' The template is loaded by pack URI from the DorsaVel assembly and merged into the
            ' panel's resources so its other entries resolve; the entry keyed "template" must be a
            ' ControlTemplate or the DirectCast throws.
            Dim templateDic As New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/PanelAutorizacionTemplate.xaml")}
            Me.Resources.MergedDictionaries.Add(templateDic)
            Me.Template = DirectCast(templateDic.Item("template"), ControlTemplate)
            Me.IsHeightSizable = False
            Me.Padding = New Thickness(10.0)
            Me.StartSize = New Size(395, 160)
            EstablecerViewModel(auth, False)
            Me.AcceptIconVisible = False
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            If String.IsNullOrEmpty(UserName) Then
                Call UserInteraction.Box(Literals.YouMustSpecifyUserOrGroup)
                Return False
            ElseIf Access = Nothing Then
                Call UserInteraction.Box(Literals.YouMustSelectAnAuthorizationType)
                Return False
            Else
                Return MyBase.GuardarCambios
            End If
        End Function

        Protected Overridable Sub SeleccionarUsuario()
            ' The current name is passed as the starting choice; a null or empty result means
            ' nothing was chosen and leaves the name unchanged.
            Dim user As String = UserAuthorizationsManager.SelectUserName(UserName)
            If user.IsNotNullOrEmpty() Then
                UserName = user
                ' CType throws unless the DataContext is a Clon; the notification makes bindings
                ' re-read the name that was just set on the panel.
                CType(DataContext, Clon).NotifySomePropertiesMightHaveChanged()
            End If
        End Sub

        Public Shared Function Show(ByVal auth As IAuthorization, ByVal userManager As IUserAuthorizationsManager) As Boolean
            Return New PanelAutorizacion(auth, userManager).ShowDialog
        End Function

    End Class

End Namespace
