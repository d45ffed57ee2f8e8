' An engine action that builds a mail message from evaluated expressions and address lists, then
' sends it through the engine's mail account SMTP client when that account is valid, or through
' SendSesMail otherwise. In testing nothing is sent and only a log line is written. SentMessage is
' set only after a branch completes without error, including the testing branch.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Net.Mail

<SDL("SEND MAIL")>
<Category("Correo electrónico")>
Public Class SendMailAction
    Inherits EngineAction

    ''' <summary>
    ''' Nothing means the action always runs.
    ''' </summary>
    Public Property Enabled As IExpression(Of Boolean)
    Public Property Subject As IExpression(Of String)
    Public Property ToAddresses As IEnumerable(Of String)
    Public Property CcAddreses As IEnumerable(Of String)
    Public Property BccAddreses As IEnumerable(Of String)
    Public Property Content As IExpression(Of String)

    Public Property Attachments As IEnumerable(Of IO.FileInfo)

    <NoSerialize>
    Public Property SentMessage As MailMessage

    Public Overrides Sub Invoke(engine As EngineContext)
        If Enabled Is Nothing OrElse Enabled.Evaluate(engine) Then
            Dim mailConfig = engine?.MailAccount
            Dim fromAddress = mailConfig?.FromMailAdress(engine)
            ' Built outside the Try, so errors while building the message are not wrapped.
            Dim message = MailMessage(engine, fromAddress)
            Try
                If CurrentDomain.IsTesting Then
                    Logger.WriteLine(Literals.EmailNotSendedParenthesesBecauseIsTesting)
                ElseIf mailConfig IsNot Nothing AndAlso mailConfig.IsValid Then
                    mailConfig.SmtpClient.Send(message)
                    Logger.WriteLine(Literals.EmailSended)
                Else
                    SendSesMail(message)
                    Logger.WriteLine(Literals.EmailSended)
                End If
                SentMessage = message
            Catch ex As Net.Mail.SmtpException
                ' The inner exception's message is used when present; exceptions other than
                ' SmtpException propagate unchanged.
                Dim innerEx = If(ex.InnerException Is Nothing, ex, ex.InnerException)
                Throw New SydadexException(String.Format(Literals.ErrorWhileSendingEmailParameterBetweenParentheses_, innerEx.Message), innerEx, False)
            End Try
        End If
    End Sub

    Private Function MailMessage(ByVal engine As EngineContext, ByVal fromAddress As MailAddress) As MailMessage
        Dim message As MailMessage
        ' Subject is evaluated without a null check, so it is required; Content may be Nothing,
        ' which leaves the body as Nothing; the body is always plain text.
        message = New MailMessage With {.Subject = Subject.Evaluate(engine), .IsBodyHtml = False, .Body = Content?.Evaluate(engine)}
        For Each iFile In EmptyIfNull(Attachments)
            message.Attachments.Add(New Net.Mail.Attachment(iFile.FullName))
        Next
        ' Each address string is converted through ToMailAddress.
        If ToAddresses IsNot Nothing Then ToAddresses.ToList.ForEach(Sub(s) message.To.Add(s.ToMailAddress))
        If CcAddreses IsNot Nothing Then CcAddreses.ToList.ForEach(Sub(s) message.CC.Add(s.ToMailAddress))
        If BccAddreses IsNot Nothing Then BccAddreses.ToList.ForEach(Sub(s) message.Bcc.Add(s.ToMailAddress))
        ' Without an account address, From is left unset.
        If fromAddress IsNot Nothing Then message.From = fromAddress
        Return message
    End Function

    Public Overrides Function ToString() As String
        Return Literals.SendMail
    End Function

End Class
