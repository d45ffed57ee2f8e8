' Local replacement (stubs/LocalServices): not a mail server. A small SMTP server, written from the callers
' (SmtpAccount, MailConfiguration and the mail actions send through System.Net.Mail.SmtpClient): EHLO/HELO,
' AUTH PLAIN/LOGIN, MAIL FROM, RCPT TO, DATA, RSET, NOOP, QUIT; each message is kept in memory, parsed
' with MimeKit, for the test to read. No relay, no TLS.
Imports System.IO
Imports System.Net.Sockets
Imports MimeKit

Public Class ReceivedMail
    Public Property From As String
    Public Property Recipients As New List(Of String)
    Public Property AuthenticatedUser As String
    Public Property Raw As String
    Public Property Message As MimeMessage

    Public ReadOnly Property Subject As String
        Get
            Return Message.Subject
        End Get
    End Property

    Public ReadOnly Property [To] As IEnumerable(Of String)
        Get
            Return Message.To.Mailboxes.Select(Function(m) m.Address)
        End Get
    End Property

    Public ReadOnly Property Body As String
        Get
            Return If(Message.TextBody, Message.HtmlBody)
        End Get
    End Property

    ''' <summary>File name and content of each attachment.</summary>
    Public ReadOnly Property Attachments As IEnumerable(Of KeyValuePair(Of String, Byte()))
        Get
            Return Message.Attachments.OfType(Of MimePart).Select(
                Function(p)
                    Using ms As New MemoryStream
                        p.Content.DecodeTo(ms)
                        Return New KeyValuePair(Of String, Byte())(p.FileName, ms.ToArray)
                    End Using
                End Function).ToList
        End Get
    End Property
End Class

Public Class SmtpServer
    Private Listener As TcpListener
    Private ReadOnly _Messages As New List(Of ReceivedMail)

    Public ReadOnly Property Port As Integer

    ''' <summary>When set, AUTH must give this user and password; else any credentials are taken.</summary>
    Public Property RequiredUser As String
    Public Property RequiredPassword As String

    Public ReadOnly Property Messages As IReadOnlyList(Of ReceivedMail)
        Get
            SyncLock _Messages
                Return _Messages.ToList
            End SyncLock
        End Get
    End Property

    Public Sub Start(Optional port As Integer = 0)
        Listener = New TcpListener(IPAddress.Loopback, port)
        Listener.Start()
        _Port = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Task.Run(AddressOf AcceptLoop)
    End Sub

    Public Sub [Stop]()
        Listener?.Stop()
        Listener = Nothing
    End Sub

    Private Async Function AcceptLoop() As Task
        Dim l = Listener
        Do
            Dim client As TcpClient
            Try
                client = Await l.AcceptTcpClientAsync()
            Catch
                Exit Do
            End Try
            Dim unused = Task.Run(Sub() Serve(client))
        Loop
    End Function

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Dim reader As New StreamReader(stream, New UTF8Encoding(False))
            Dim writer As New StreamWriter(stream, New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
            Dim mail As New ReceivedMail
            Dim user As String = Nothing
            Try
                writer.WriteLine("220 localhost SMTP (local replacement)")
                Do
                    Dim line = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim verb = line.Split(" "c)(0).ToUpperInvariant()
                    Select Case verb
                        Case "EHLO"
                            writer.WriteLine("250-localhost")
                            writer.WriteLine("250-AUTH PLAIN LOGIN")
                            writer.WriteLine("250-8BITMIME")
                            ' SIZE is advertised, but the DATA loop takes a message of any length.
                            ' A server following RFC 1870 refuses mail larger than the size it
                            ' announces.
                            writer.WriteLine("250 SIZE 52428800")
                        Case "HELO"
                            writer.WriteLine("250 localhost")
                        Case "AUTH"
                            Dim parts = line.Split(" "c)
                            Dim name As String, password As String
                            If parts(1).ToUpperInvariant() = "PLAIN" Then
                                Dim b64 = If(parts.Length > 2, parts(2), Nothing)
                                If b64 Is Nothing Then writer.WriteLine("334 ") : b64 = reader.ReadLine()
                                Dim fields = Encoding.UTF8.GetString(Convert.FromBase64String(b64)).Split(ChrW(0))
                                name = fields(1) : password = fields(2)
                            Else
                                Dim b64 = If(parts.Length > 2, parts(2), Nothing)
                                If b64 Is Nothing Then writer.WriteLine("334 VXNlcm5hbWU6") : b64 = reader.ReadLine()
                                name = Encoding.UTF8.GetString(Convert.FromBase64String(b64))
                                writer.WriteLine("334 UGFzc3dvcmQ6")
                                password = Encoding.UTF8.GetString(Convert.FromBase64String(reader.ReadLine()))
                            End If
                            If RequiredUser Is Nothing OrElse (name = RequiredUser AndAlso password = RequiredPassword) Then
                                user = name
                                writer.WriteLine("235 2.7.0 Authentication successful")
                            Else
                                writer.WriteLine("535 5.7.8 Authentication credentials invalid")
                            End If
                        Case "MAIL"
                            If RequiredUser IsNot Nothing AndAlso user Is Nothing Then
                                writer.WriteLine("530 5.7.0 Authentication required")
                            Else
                                mail = New ReceivedMail With {.From = Address(line), .AuthenticatedUser = user}
                                writer.WriteLine("250 OK")
                            End If
                        Case "RCPT"
                            ' RCPT is taken even before any MAIL. RFC 5321 has a server answer a
                            ' command sent out of sequence with 503.
                            mail.Recipients.Add(Address(line))
                            writer.WriteLine("250 OK")
                        ' DATA is accepted with no MAIL or RCPT before it, where RFC 5321 gives
                        ' 503. The message kept then has no recipients and a From of Nothing.
                        Case "DATA"
                            writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim data As New StringBuilder
                            Do
                                Dim l = reader.ReadLine()
                                If l Is Nothing OrElse l = "." Then Exit Do
                                If l.StartsWith("..") Then l = l.Substring(1)
                                data.Append(l).Append(vbCrLf)
                            Loop
                            mail.Raw = data.ToString
                            mail.Message = MimeMessage.Load(New MemoryStream(Encoding.UTF8.GetBytes(mail.Raw)))
                            SyncLock _Messages
                                _Messages.Add(mail)
                            End SyncLock
                            mail = New ReceivedMail With {.AuthenticatedUser = user}
                            writer.WriteLine("250 OK queued")
                        Case "RSET"
                            mail = New ReceivedMail With {.AuthenticatedUser = user}
                            writer.WriteLine("250 OK")
                        Case "NOOP"
                            writer.WriteLine("250 OK")
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            writer.WriteLine("502 5.5.2 Command not implemented")
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Private Shared Function Address(line As String) As String
        Dim start = line.IndexOf("<"c)
        Dim [end] = line.IndexOf(">"c)
        If start < 0 OrElse [end] < start Then Return line.Substring(line.IndexOf(":"c) + 1).Trim
        Return line.Substring(start + 1, [end] - start - 1)
    End Function
End Class
