' Keeps a desktop Cognito login across sessions by storing the token on disk. Authenticate runs
' DesktopOAuthFlow with SaveToken as its callback, and ReadToken later decrypts the stored file
' and exchanges its content through the base Refresh for a new WebToken. Every path comes from
' DefaultTokenDirectory, so ClientId must be set before any file is touched.
Imports Sydadex.Sql

Public Class DesktopCognitoApplicationClient
    Inherits CognitoApplicationClient

    Public Sub New(userPool As CognitoUserPool)
        MyBase.New(userPool)
    End Sub

    Public Sub SaveToken(token As WebToken)
        token.Save(Me.DefaultRefreshTokenFile)
    End Sub

    Public Sub DeleteSavedToken()

        ' Both per-user files are removed, so the next ReadToken finds no file and returns
        ' Nothing.
        Me.DefaultRefreshTokenFile.DeleteIfExists(Nothing)
        Me.NorterenHomeFile.DeleteIfExists(Nothing)

    End Sub

    Public Overrides Function ReadToken() As WebToken
        If Me.DefaultRefreshTokenFile.Exists Then
            ReadToken = Me.ReadToken(Me.DefaultRefreshTokenFile)
        Else
            ReadToken = Nothing
        End If
    End Function

    Public Overloads Function ReadToken(file As IO.FileInfo) As WebToken

        Dim json As String = file.TryReadAllText.TryDecrypt(Nothing)
        If json Is Nothing Then Return Nothing
        ' The decrypted text is sent to Refresh as the refresh token, and a failed refresh gives
        ' Nothing instead of an exception.
        Return CoreModule.[Try](Function() Me.Refresh(json), Nothing)

    End Function

    Public ReadOnly Property DefaultTokenDirectory As IO.DirectoryInfo

        Get

            Dim tokens = SydadexDirectories.TempDirectory.CombineDirectory("tokens")
            ' For Windows user jo the folder is tokens, then the ClientId, then "user jo", all
            ' under the temp directory.
            Dim userDir = String.Format("user {0}", CurrentDomain.WindowsUserName.ToValidFilename).NoTranslate
            Return tokens.
                    CombineDirectory(Me.ClientId).
                    CombineDirectory(userDir)
        End Get

    End Property

    Public ReadOnly Property DefaultRefreshTokenFile As IO.FileInfo
        Get
            Return Me.DefaultTokenDirectory.Combine("refreshToken.txt")
        End Get
    End Property

    Public ReadOnly Property NorterenHomeFile As IO.FileInfo
        Get
            Return Me.DefaultTokenDirectory.Combine("norterenHome.json")
        End Get
    End Property

    Public Overrides Async Function Authenticate() As Task(Of WebToken)

        Return Await DesktopOAuthFlow.Authenticate(Me, AddressOf Me.SaveToken)

    End Function

    Public Async Function Logout() As Task
        Me.DeleteSavedToken()
        Await DesktopOAuthFlow.Logout(Me)
    End Function

End Class
