' Mail helpers build a MailMessage, add recipients and attachments, and send it through
' Statics.SystemMail. The sending step can optionally log the first recipient and the subject.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Net.Mail

Public Module ExtensionesDeMailAddress

    <Extension()> _
    Public Sub SendMail(address As MailAddress, subject As String, body As String, Optional file As FileInfo = Nothing)
        Dim Msg As New MailMessage With {
            .Subject = subject,
            .Body = body
        }
        ' The attachment is read from the file's stream under the file's own name.
        If file IsNot Nothing Then AddAttachment(Msg, file.ToFileLocation())
        SendMailTo(Msg, address)
    End Sub

    <Extension()> _
    Public Sub SendMailTo(msg As MailMessage, address As MailAddress)
        SendMailTo(msg, {address})
    End Sub

    <Extension()>
    Public Sub SendMailTo(msg As MailMessage, addresses As IEnumerable(Of MailAddress))
        msg.To.AddRange(addresses)
        msg.SendMail()
    End Sub

    <Extension()> _
    Public Sub SendMail(msg As MailMessage, Optional ByVal logger As Logger = Nothing)
        ' After sending, the logger, when one is given, records only the first recipient address
        ' and the subject.
        Statics.SystemMail.SendEmail(msg, Nothing)
        logger?.WriteLine(String.Format(Language.Literals.SentEmailToParameterWithSubjectParameterBetweenQuotes, msg.To.FirstOrDefault?.Address, msg.Subject))
    End Sub

    <Extension()> _
    Public Sub TrySendMail(address As MailAddress, subject As String, body As String)
        Try
            ' Under testing no mail is sent at all.
            If CurrentDomain.IsTesting Then Exit Sub
            address.SendMail(subject, body)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    <Extension()> _
    Public Sub AddAttachment(msg As MailMessage, file As FileLocation)
        msg.Attachments.Add(New Attachment(file.ReadStream, file.FileName))
    End Sub

    <Extension()> _
    Public Sub AddAttachment(msg As MailMessage, content As String, name As String)
        Dim Attachment = New Attachment(content.ToStream, name)
        msg.Attachments.Add(Attachment)
    End Sub

    <Extension()>
    Public Sub AddIfNotNull(addresses As MailAddressCollection, address As String)
        ' A Nothing address is skipped instead of being added.
        If address Is Nothing Then Exit Sub
        addresses.Add(address.ToMailAddress(Nothing))
    End Sub

End Module
