Imports System.Net.Mail
Imports Sydadex.Sql

Public Module ExtensionesDeMailAddress

    ''' <summary> Envía un correo de manera sincrónica usando Diredccionado de Amazon </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub SendMail(ByVal address As MailAddress, ByVal subject As String, ByVal body As String)
        ' No From is set here, so the sender depends on SendSesMail; only the one recipient,
        ' subject and body are filled in.
        Dim message = New MailMessage With {.Subject = subject, .Body = body}
        message.To.Add(address)
        SendSesMail(message)
    End Sub

    ''' <summary> Intenta enviar un correo. Si ocurre algún error, se ignora </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub TrySendMail(ByVal address As MailAddress, ByVal subject As String, ByVal body As String)
        Try
            ' Nothing is sent while testing, and any exception from sending is swallowed.
            If Not CurrentDomain.IsTesting Then SendMail(address, subject, body)
        Catch ex As Exception

        End Try
    End Sub

End Module
