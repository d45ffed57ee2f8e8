' Edits a host URL, user name and password for network credentials, and lets the user test them
' before saving. The URL is kept as text in StringHost and exposed as a Uri through Host, which
' both saving and verification check. VerifyAccount swaps the global network credentials for the
' edited ones and downloads the host on a background task. It then reports the outcome and
' restores the previous credentials whether or not the download succeeds. Saving reaches the base
' class only when the host is a well-formed absolute URI.
Imports System.Windows
Imports System.Windows.Media
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Controls

Namespace Paneles

    ''' <summary>
    ''' Interaction logic for PanelNetworkCredential.xaml
    ''' </summary>
    Partial Public Class PanelNetworkCredential

        Inherits PanelBase

        ''' <summary>
        ''' Shared, so the bitmap is loaded once for the type; it is the idle image of the verify
        ''' button and is put back after every verification.
        ''' </summary>
        Private Shared ReadOnly CheckImage As ImageSource = Recursos.BitmapImage("/Resources/img/32x32/check.png")

        ''' <summary>
        ''' Raw text typed for the host, which may not parse as a URI even when Host does not.
        ''' </summary>
        Private _StringHost As String
        Public Property StringHost As String
            Get
                Return _StringHost
            End Get
            Set(value As String)
                _StringHost = value
            End Set
        End Property

        <ModelProperty>
        Public Property Host As Uri
            Get
                Dim text = Me.StringHost
                ' Null text gives a null Uri without attempting a conversion; any other text goes
                ' through TryToUri.
                If text Is Nothing Then Return Nothing
                Return text.TryToUri
            End Get
            Set(value As Uri)
                ' Setting Host to Nothing clears the text; otherwise the URI's string form is
                ' stored, so Host always round-trips through StringHost.
                Me.StringHost = If(value Is Nothing, Nothing, value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Nombre de usuario asociado a las credenciales de red.
        ''' </summary>
        <ModelProperty>
        Public Property Username As String

        ''' <summary>
        ''' Contraseña asociada a las credenciales de red.
        ''' </summary>
        <ModelProperty>
        Public Property Password As String

        ''' <summary>
        ''' Inicializa una nueva instancia de PanelNetworkCredential
        ''' </summary>
        ''' <param name="credentials">Objeto de conexión que contiene lod datos a asociar.</param>
        Private Sub New(ByVal credentials As HostNetworkCredentials)
            MyBase.New(ValmeZo.Language.Literals.NetworkCredential)
            Me.InitializeComponent()
            ' Opens the window at its minimum size.
            Me.StartSize = New Size(MinWidth, MinHeight)
            '***
            Me.IsHeightSizable = False
            Me.AcceptIconVisible = False
            '***
            EstablecerViewModel(credentials, False)
        End Sub

        Public Property VerificationImage As ImageSource = CheckImage

        Public Property VerificationText As String = ValmeZo.Language.Literals.Verify

        ''' <summary>
        ''' Also feeds the can-execute predicate of CheckCredentialCommand.
        ''' </summary>
        Public Property IsVerifyingAccount As Boolean

        Public Overrides Function GuardarCambios() As Boolean
            ' The message quotes StringHost rather than Host, so the user sees exactly what was
            ' typed.
            Dim validUrl = Host.IsWellFormedAbsoluteUri
            If Not validUrl Then UserInteraction.Box(String.Format(ValmeZo.Language.Literals.UrlIncorrectFormatParameterBetweenQuotes, Me.StringHost))
            ' AndAlso short-circuits, so the base save never runs for an invalid URL.
            Return validUrl AndAlso MyBase.GuardarCambios()
        End Function

        ''' <summary>
        ''' The predicate is False while a verification runs, preventing a second run from capturing
        ''' the temporary credentials as the ones to restore.
        ''' </summary>
        Public Property CheckCredentialCommand As Comando = New Comando(AddressOf VerifyAccount, Function() Not IsVerifyingAccount)

        Public Shared Function Show(ByVal credentials As HostNetworkCredentials) As Boolean
            ' The constructor is private, so this is the way callers open the panel; it returns
            ' MostrarVentana's result.
            Return VentanaBase.MostrarVentana(New PanelNetworkCredential(credentials))
        End Function

        ''' <summary>
        ''' Determina si la URL es válida y además si se puede consultar en el momento.
        ''' </summary>
        Public Async Sub VerifyAccount()
            '**
            '** Esto también se hace en el método GuardarCambios, pero si no se comprueba aquí,
            '** 'ValmeZo.Config.Common.NetworkCredentials = {...}' salta una excepción irrecuperable.
            '**
            If Not Host.IsWellFormedAbsoluteUri Then
                ' Leaves before the global configuration is touched, so nothing needs restoring.
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.UrlIncorrectFormatParameterBetweenQuotes, Me.StringHost))
                Exit Sub
            End If
            '**
            Dim oldNetCreds = ValmeZo.Config.Common.NetworkCredentials
            ' oldNetCreds is captured before the Try so the Finally block can always put it back.
            Try
                IsVerifyingAccount = True
                ' Switches the button to its busy state until the test finishes.
                VerificationImage = ImagenesAnimadas.LoadingAnimado
                VerificationText = ValmeZo.Language.Literals.Verifying
                '**
                '** Inyectar las credenciales de conexión actuales en las credenciales de host.
                '**
                ValmeZo.Config.Common.NetworkCredentials = {
                    New HostNetworkCredentials With {
                        .Host = Host,
                        .Username = Username,
                        .Password = Password
                    }
                }
                '**
                Dim testUri As Uri = Host
                ' Host is copied to a local so the background work uses the value at the moment
                ' verification started, even if the field is edited meanwhile.
                Dim testResult As ExecutionResult = Nothing
                ' Download errors are caught inside the task and become an error result, so the
                ' outer Catch only sees failures elsewhere.
                Await ViewModelClon.RunTask(Sub()
                                                Try
                                                    ' The downloaded content is discarded; only whether
                                                    ' the request succeeds matters.
                                                    testUri.DownloadString(CType(Nothing, HttpClientOptions))
                                                    testResult = New ExecutionResult(
                                                        String.Format(ValmeZo.Language.Literals.ParameterHasBeenAccessedSuccessfully, testUri.ToString),
                                                        MessageStyle.Ok)
                                                Catch ex As Exception
                                                    testResult = New ExecutionResult(ex.Message, MessageStyle.ErrorOrException)
                                                End Try
                                            End Sub)
                '**
                VerificationImage = CheckImage
                VerificationText = ValmeZo.Language.Literals.Verify
                IsVerifyingAccount = False
                '***
                ViewModelClon.NotifySomePropertiesMightHaveChanged()
                '***
                UserInteraction.Box(testResult)
            Catch ex As Exception
                ' Same reset as the success path, so the button is not left disabled in its busy
                ' state.
                VerificationImage = CheckImage
                VerificationText = ValmeZo.Language.Literals.Verify
                IsVerifyingAccount = False
                '***
                ViewModelClon.NotifySomePropertiesMightHaveChanged()
                '***
                UserInteraction.Box(ex)
                '***
            Finally
                ' Runs after the awaited task has finished, so the edited credentials are in
                ' effect only for the test download.
                ValmeZo.Config.Common.NetworkCredentials = oldNetCreds
            End Try
        End Sub

    End Class

End Namespace
