' Holds SMTP account settings and tests them at two depths. TestSmtpConnection speaks raw SMTP
' over a socket: greeting, HELO and, with SSL, STARTTLS, with each reply code checked by
' CheckResponse. TestSmtpAccount runs that check first. Only if it passes does it send a real
' message through the SmtpClient built from the same settings, then map the outcome to an
' ExecutionResult.
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Text
Imports Sydadex.Sql
Imports System.Threading

<SDL("SMTP ACCOUNT", SerializationModes.Xml)>
Public Class SmtpAccount
  Public Property Host As String
  Public Property Port As Integer
  Public Property Username As String
  Public Property Password As String
  Public Property IsSsl As Boolean
  Public Property FromAddress As String
  Public Property DisplayName As String

  ''' <summary>The account's user and password; Nothing without a user (the default credentials are used then).</summary>
  Public ReadOnly Property NetworkCredentials As Net.NetworkCredential
    Get
      Return If(Username.IsNullOrEmpty, Nothing, New Net.NetworkCredential(Username, Password))
    End Get
  End Property

  Public Function IsValid() As Boolean
    ' Only the host and a nonzero port are required; credentials are optional here.
    Return Not Me.Host.IsNullOrEmptyOrSpaces AndAlso Me.Port <> 0
  End Function

  Public Function SmtpClient() As SmtpClient
    Return New SmtpClient With {
      .Host = Me.Host,
      .Port = Me.Port,
      .EnableSsl = Me.IsSsl,
      .DeliveryMethod = SmtpDeliveryMethod.Network,
      .UseDefaultCredentials = Me.NetworkCredentials Is Nothing,
      .Credentials = Me.NetworkCredentials}
  End Function

  Public Function TestSmtpAccount() As ExecutionResult
    If TestSmtpConnection() Then
      ' Reached only after the connection test passes, so a missing user name is reported
      ' separately from an unreachable server.
      If Username.IsNullOrEmpty Then
        Return New ExecutionResult(Language.Literals.TheUserNameMustBeEntered, ExecutionResultType.Error)
      Else
        Try
          Dim c = Me.SmtpClient
          Dim m As New MailMessage()
          ' The message is sent from the user name to itself, so Username must convert to a mail
          ' address.
          m.From = Username.ToMailAddress
          m.Subject = "Test email"
          m.Body = "Test email body"
          m.To.Add(Username)
          c.Send(m)
          Return New ExecutionResult(Language.Literals.AllAccountDataCorrectlyEvaluated, ExecutionResultType.Correct)
        Catch e As SmtpException
          ' A server that demands STARTTLS first is reported as a warning about credentials rather
          ' than an error.
          If e.StatusCode = SmtpStatusCode.MustIssueStartTlsFirst Then
            Return New ExecutionResult(Language.Literals.TestsSmtpAccountWrongCredentialsMessage, ExecutionResultType.Warning)
          Else
            Return New ExecutionResult(Language.Literals.AnUnidentifiedErrorOccurredWhileSendingTheTestEmail & vbNewLine & vbNewLine & e.Message, ExecutionResultType.Error)
          End If
        Catch e As Exception
          Return New ExecutionResult(Language.Literals.AnUnidentifiedErrorOccurredWhileSendingTheTestEmail & vbNewLine & vbNewLine & e.Message, ExecutionResultType.Error)
        End Try
      End If
    Else
      Return New ExecutionResult(Language.Literals.CouldNotConnectMailServerCheckFieldAndRetry, ExecutionResultType.Error)
    End If
  End Function


  Public Function TestSmtpConnection() As Boolean
    Try
      Dim ipAddress = DNS.GetHostEntry(Host)
      ' Only the first resolved address is tried.
      Dim endPoint = New IPEndPoint(ipAddress.AddressList(0), Port)

      Using socket As New Socket(endPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
        socket.Connect(endPoint)

        ' 220 is the server greeting, 250 acknowledges HELO, and 220 after STARTTLS means ready
        ' for TLS. Any other code ends the test with False.
        If Not CheckResponse(socket, 220) Then Return False
        SendData(socket, $"HELO {DNS.GetHostName()}" & vbCrLf)
        If Not CheckResponse(socket, 250) Then Return False

        If IsSsl Then
          SendData(socket, "STARTTLS" & vbCrLf)

          If Not CheckResponse(socket, 220) Then
            socket.Close()
            Return False
          End If
        End If
        Return True
      End Using
    Catch
      Return False
    End Try
  End Function

  Private Shared Sub SendData(socket As Socket, data As String)
    Dim dataArray = Encoding.ASCII.GetBytes(data)
    socket.Send(dataArray, 0, dataArray.Length, SocketFlags.None)
  End Sub

  Private Shared Function CheckResponse(socket As Socket, expectedCode As Integer) As Boolean
    Dim inicio = Date.Now

    ' Polls every 100 ms until data arrives, and gives up with False once the SecondsElapsed check
    ' exceeds 10.
    Do While socket.Available = 0
      If inicio.SecondsElapsed(2) > 10 Then Return False
      Thread.Sleep(100)
    Loop
    Dim responseArray As Byte() = New [Byte](1023) {}
    socket.Receive(responseArray, 0, socket.Available, SocketFlags.None)
    ' Only the first three characters, the reply code, are parsed; for example, "250 OK" gives
    ' 250.
    Dim responseData As String = Encoding.ASCII.GetString(responseArray).Substring(0, 3)

    If Convert.ToInt32(responseData) = expectedCode Then
      Return True
    Else
      Return False
    End If
  End Function

End Class
