' Shows a dialog that edits a clone of a GitHub token and, when accepted, copies the edited values
' back into the object the caller passed in. Saving is refused when a non-empty token has no
' successful validation result from the embedded control.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql

Namespace Paneles
Public Class PanelGitHubToken : Inherits PanelBase

    Public ReadOnly Property GitHubToken As GitHubToken
    Private ReadOnly OriginalToken As GitHubToken

    Private Sub New(token As GitHubToken)
        MyBase.New(ValmeZo.Language.Literals.GithubAccount)
        InitializeComponent()
        OriginalToken = token
        ' Edits go to a clone, so cancelling leaves the caller's token untouched.
        GitHubToken = token.CronoClone
        StartSize = New Size(MinWidth, MinHeight)
        MostrarBtnCancelar = True
        AcceptIconVisible = False
        IsHeightSizable = False
        IsWidthSizable = False
        DataContext = New Clon(Me)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        If GitHubToken.Token.IsNotNullOrEmpty Then
            If githubControl.TokenInfo Is Nothing OrElse githubControl.TokenInfo.Status <> ExecutionStatus.Correct Then
                UserInteraction.Box(ValmeZo.Language.Literals.InvalidToken)
                Return False
            End If
        End If
        ' Serializing the clone into OriginalToken updates the caller's instance in place, which
        ' is why ShowGlobalConfig can read token after Show returns.
        GitHubToken.CronoSerialize.CronoDeserializeInto(OriginalToken)
        Return True
    End Function

    Public Shared Shadows Function Show(token As GitHubToken) As Boolean
        Return MostrarVentana(New PanelGitHubToken(token))
    End Function

    Public Shared Function ShowGlobalConfig() As Boolean
        Dim token As IGitHubToken = Config.Common.GitHubToken.IfIsNull(Function() New GitHubToken)
        If Show(CType(token, GitHubToken)) Then
            Config.Common.GitHubToken = If(token.Token.IsNullOrEmpty, Nothing, token)
            Config.Common.Save()
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
