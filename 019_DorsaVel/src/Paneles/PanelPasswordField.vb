Imports System.Windows.Controls

Namespace Paneles

    ''' <summary>
    ''' The title and the explanation of the password dialog.
    ''' </summary>
    Public Class PanelPasswordFieldOptions
        Public Property WindowTitle As String
        Public Property Information As String
    End Class

    ''' <summary>
    ''' Asks for a password (e.g. the one of a protected document).
    ''' </summary>
    Public Class PanelPasswordField
        Inherits PanelBase

        Private ReadOnly Box As New PasswordBox With {.Margin = New Thickness(0, 6, 0, 0), .MinWidth = 250}

        Private Sub New(options As PanelPasswordFieldOptions)
            MyBase.New(options?.WindowTitle)
            Dim panel As New StackPanel With {.Margin = New Thickness(8)}
            If Not String.IsNullOrEmpty(options?.Information) Then panel.Children.Add(New TextBlock With {.Text = options.Information, .TextWrapping = TextWrapping.Wrap, .MaxWidth = 400})
            panel.Children.Add(Box)
            Items.Add(panel)
            IsHeightSizable = False
            AcceptIconVisible = False
            BtnAceptarSoloCierra = True
            AddHandler Loaded, Sub() Box.Focus()
        End Sub

        ''' <summary>
        ''' The password typed; IsAccepted is False when the dialog was cancelled.
        ''' </summary>
        Public Shared Function Show(options As PanelPasswordFieldOptions) As PanelResult(Of String)
            Dim p As New PanelPasswordField(options)
            Return If(VentanaBase.MostrarVentana(p), New PanelResult(Of String)(p.Box.Password, True), PanelResult(Of String).Cancelled)
        End Function

    End Class

    ''' <summary>
    ''' Sets a new password: typed twice, accepted only when both agree.
    ''' </summary>
    Public Class PanelSetPassword
        Inherits PanelBase

        Private ReadOnly Box1 As New PasswordBox With {.Margin = New Thickness(0, 2, 0, 2), .MinWidth = 250}
        Private ReadOnly Box2 As New PasswordBox With {.Margin = New Thickness(0, 2, 0, 2), .MinWidth = 250}

        Private Sub New()
            MyBase.New(Literals.ProtectDocumentWithPassword)
            Dim panel As New StackPanel With {.Margin = New Thickness(8)}
            panel.Children.Add(Box1)
            panel.Children.Add(Box2)
            Items.Add(panel)
            IsHeightSizable = False
            AcceptIconVisible = False
            AddHandler Loaded, Sub() Box1.Focus()
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            If Box1.Password <> Box2.Password Then
                UserInteraction.Box(Literals.ThePasswordsDoNotMatch)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' The new password; IsAccepted is False when the dialog was cancelled.
        ''' </summary>
        Public Shared Function Show() As PanelResult(Of String)
            Dim p As New PanelSetPassword
            Return If(VentanaBase.MostrarVentana(p), New PanelResult(Of String)(p.Box1.Password, True), PanelResult(Of String).Cancelled)
        End Function

    End Class

    ''' <summary>
    ''' Tells that a service needs the user to sign in, and offers to do it: the GitHub token, or the
    ''' Norteren account.
    ''' </summary>
    Public Class PanelAuthenticate
        Inherits PanelBase

        Private Sub New(title As String, description As String)
            MyBase.New(title)
            Items.Add(New TextBlock With {.Text = description, .TextWrapping = TextWrapping.Wrap, .MaxWidth = 420, .Margin = New Thickness(8)})
            IsHeightSizable = False
            AcceptIconVisible = False
            BtnAceptarSoloCierra = True
        End Sub

        ''' <summary>
        ''' Accepting opens the GitHub token of the global configuration.
        ''' </summary>
        Public Shared Sub ShowDialogGitHub(title As String, description As String)
            If VentanaBase.MostrarVentana(New PanelAuthenticate(title, description)) Then PanelGitHubToken.ShowGlobalConfig()
        End Sub

        ''' <summary>
        ''' Accepting signs in to Norteren.
        ''' </summary>
        Public Shared Sub ShowDialogNorteren(title As String, description As String)
            If VentanaBase.MostrarVentana(New PanelAuthenticate(title, description)) Then GlobalApplicationViewModel.SignIn()
        End Sub

    End Class

End Namespace
