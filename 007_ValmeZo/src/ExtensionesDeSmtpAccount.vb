' Builds System.Net mail objects from a MailConfiguration: login credentials, and a sender address
' whose display name goes through engine replacements.
Imports System.Runtime.CompilerServices
Imports System.Net
Imports System.Net.Mail
Imports Sydadex.Sql

Public Module ExtensionesDeSmtpAccount

    <Extension> Public Function NetworkCredentials(account As MailConfiguration) As NetworkCredential

        ' No account or no username means no credentials at all.
        If account Is Nothing OrElse account.Username Is Nothing Then Return Nothing
        If Not String.IsNullOrEmpty(account.Password) Then
            Return New NetworkCredential(account.Username, account.Password)
        Else
            ' A null password becomes String.Empty, so the credential always carries a non-null
            ' password.
            Return New NetworkCredential(account.Username, String.Empty)
        End If

    End Function

    <Extension> Public Function FromMailAdress(MailAccount As MailConfiguration, engine As EngineContext) As MailAddress

        ' Both this and the next line are null-propagated, so a Nothing account yields Nothing.
        Dim displayName As String = MailAccount?.DisplayName?.ApplyReplacements(engine)
        Return MailAccount?.FromAddress.ToMailAddress(displayName)

    End Function

End Module
