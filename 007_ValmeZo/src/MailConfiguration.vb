' Holds SMTP settings, whose serialization attributes skip empty or default values, and builds an
' SmtpClient from them. TestSmtpAccount checks an account in two stages. First TestSmtpConnection
' runs a raw TCP exchange that expects a 220 greeting, a 250 reply to HELO and, when SSL is on, a
' 220 reply to STARTTLS. Only after that passes is a real test message sent through SmtpClient,
' and each stage's failure maps to a different result message.
Imports System.Net
Imports System.Net.Mail
Imports Sydadex.Sql

<SDL("MAIL CONFIGURATION", SerializationModes.Xml)>
<ObsoleteName("SMTP ACCOUNT")>
Public Class MailConfiguration
   <DontSerializeEmpty>
   Public Property DisplayName As String
   <DontSerializeEmpty>
   Public Property FromAddress As String
   <DontSerializeDefaultValue> <DefaultValue("")>
   Public Property Host As String

   <DontSerializeDefaultValue> <DefaultValue(0)>
   Public Property Port As Integer

   <DontSerializeDefaultValue> <DefaultValue("")>
   Public Property Username As String

   <DontSerializeDefaultValue> <DefaultValue("")>
   Public Property Password As String

   <DontSerializeDefaultValue> <DefaultValue(False)>
   Public Property IsSsl As Boolean

   Public Function IsValid() As Boolean
      ' A usable configuration needs a non-blank host and a non-zero port; credentials are not
      ' checked here.
      Return Not String.IsNullOrWhiteSpace(Host) AndAlso Port <> 0
   End Function

   Public Function SmtpClient() As Mail.SmtpClient
      ' Default credentials are used exactly when NetworkCredentials returns Nothing.
      Return New Mail.SmtpClient() With {.Host = Host, .Port = Port, .EnableSsl = IsSsl, .DeliveryMethod = SmtpDeliveryMethod.Network, .UseDefaultCredentials = Me.NetworkCredentials() Is Nothing, .Credentials = Me.NetworkCredentials}
   End Function

   Public Function TestSmtpAccount() As ExecutionResult
      If TestSmtpConnection() Then
         If Username.IsNullOrEmpty Then
            Return New ExecutionResult(Language.Literals.TheUserNameMustBeEntered)
         Else
            Try
               Dim s As Mail.SmtpClient = Me.SmtpClient()
               Dim msg As New MailMessage()
               ' The user name serves as both sender and recipient, so it must convert to a mail
               ' address.
               msg.From = Username.ToMailAddress(Nothing)
               msg.Subject = "Test email"
               msg.Body = "Test email body"
               msg.To.Add(Username)
               s.Send(msg)

               Return New ExecutionResult(Language.Literals.AllAccountDataCorrectlyEvaluated, MessageStyle.Feliz)
            Catch ex As SmtpException
               ' This status code is shown to the user as a credentials problem. Every other
               ' failure shows the exception text after two line breaks.
               If ex.StatusCode = Mail.SmtpStatusCode.MustIssueStartTlsFirst Then
                  Return New ExecutionResult(Language.Literals.TestsSmtpAccountWrongCredentialsMessage, MessageStyle.Oops)
               Else
                  Return New ExecutionResult(Language.Literals.AnUnidentifiedErrorOccurredWhileSendingTheTestEmail & vbCrLf & vbCrLf & ex.Message)
               End If
            Catch ex As Exception
               Return New ExecutionResult(Language.Literals.AnUnidentifiedErrorOccurredWhileSendingTheTestEmail & vbCrLf & vbCrLf & ex.Message)
            End Try
         End If
      Else
         Return New ExecutionResult(Language.Literals.CouldNotConnectMailServerCheckFieldAndRetry)
      End If
   End Function

   Public Function TestSmtpConnection() As Boolean
      Try

         Dim hostEntry As IPHostEntry = Net.Dns.GetHostEntry(Me.Host)
         ' Only the first resolved address is tried. An empty list, a failed lookup or a refused
         ' connection throws into the catch and yields False.
         Dim endpoint As New IPEndPoint(hostEntry.AddressList(0), Me.Port)
         Using socket As New Net.Sockets.Socket(endpoint.AddressFamily, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)

            socket.Connect(endpoint)

            'Checks greeting sent from the server -> need to return "220"
            If Me.CheckResponse(socket, 220) = False Then
               Return False
            End If

            ' The local machine's host name identifies the client in HELO, and the server must
            ' accept it with 250.
            SendData(socket, $"HELO {Net.Dns.GetHostName()}" & vbCrLf)
            If Me.CheckResponse(socket, 250) = False Then
               Return False
            End If

            If IsSsl Then
               ' When SSL is on, the server must accept STARTTLS with 220. No TLS handshake
               ' follows; the probe ends here.
               SendData(socket, "STARTTLS" & vbCrLf)
               If Me.CheckResponse(socket, 220) = False Then
                  socket.Close()
                  Return False
               End If
            End If

            Return True
         End Using
      Catch ex As Exception
         Return False
      End Try
   End Function

   Private Shared Sub SendData(ByVal socket As Net.Sockets.Socket, ByVal data As String)
      Dim msg As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(data)
      socket.Send(msg, 0, msg.Length, Net.Sockets.SocketFlags.None)
   End Sub

   Private Shared Function CheckResponse(ByVal socket As Net.Sockets.Socket, ByVal expectedCode As Integer) As Boolean
      Dim dtStart As DateTime = Now
      ' Polls every 100 ms and gives up once SecondsElapsed reports more than 10 with no data
      ' waiting.
      While socket.Available = 0
         If dtStart.SecondsElapsed(0) > 10 Then
            Return False
         End If
         Threading.Thread.Sleep(100)
      End While

      Dim data As Byte() = New Byte(1023) {}
      socket.Receive(data, 0, socket.Available, Net.Sockets.SocketFlags.None)
      ' The reply code is read from the first three ASCII characters, so "250 OK" gives 250. A
      ' non-numeric start throws, which TestSmtpConnection's catch turns into False.
      If Convert.ToInt32(System.Text.ASCIIEncoding.ASCII.GetString(data).Substring(0, 3)) = expectedCode Then
         Return True
      Else
         Return False
      End If
   End Function
End Class
