Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports Sydadex.Sql

''' <summary> Login-logout flow within desktop applications </summary>
Public NotInheritable Class DesktopOAuthFlow
    ''' <summary> Current authorization's cancellation token </summary>
    Private Shared CurrentAuthCancellationTokenSource As Threading.CancellationTokenSource
    ''' <summary> Object for locking-based synchronization and preventing concurrent access to certain resources </summary>
    Private Shared ReadOnly Locker As New Object

    ''' <summary> Creates a new HttpListener and returns it after calling listener.Start() </summary>
    Private Shared Function StartListener(ByVal uri As Uri) As HttpListener
        Try
            Dim listener As New HttpListener
            Dim normalizedUri = uri.ToString
            If Not normalizedUri.EndsWith("/") Then
                normalizedUri += "/"
            End If
            listener.Prefixes.Add(normalizedUri)
            listener.Start()
            Return listener
        Catch ex As Exception
            Throw New SydadexException(Language.Literals.AnErrorOccurredWhileTryingToCreateTheLoginListener, ex, False)
        End Try
    End Function

    ''' <summary> Starts a Login/Signup flow within a HttpListener server using the specified <paramref name="client"/> </summary>
    Public Shared Async Function Authenticate(Of T)(ByVal client As IOAuthLoginClient(Of T),
                                                    Optional ByVal onTokenRetrievedDelegate As Action(Of T) = Nothing) As Task(Of T)
        ' Each call gets its own source. Starting a new sign-in cancels the previous pending one,
        ' so only the latest flow can finish.
        Dim myCts As New Threading.CancellationTokenSource
        SyncLock Locker
            If CurrentAuthCancellationTokenSource IsNot Nothing AndAlso
               Not CurrentAuthCancellationTokenSource.IsCancellationRequested Then
                'Cancel the current task
                CurrentAuthCancellationTokenSource.Cancel()
            End If
            'Set my cancellation token
            CurrentAuthCancellationTokenSource = myCts
        End SyncLock

        Dim CurrentAccount = Await Authenticate(client, onTokenRetrievedDelegate, myCts.Token)

        ' If a newer sign-in replaced this source while the flow ran, the result is thrown away
        ' and cancellation is reported, even when a token was obtained.
        SyncLock Locker
            'Unset the cancellation source if it is still my own
            If CurrentAuthCancellationTokenSource Is myCts Then
                CurrentAuthCancellationTokenSource = Nothing
                Return CurrentAccount
            Else
                Throw New OperationCanceledException
            End If
        End SyncLock
    End Function

    ''' <summary> Starts a Login/Signup flow within a HttpListener server using the specified <paramref name="client"/> </summary>
    Private Shared Async Function Authenticate(Of T)(ByVal client As IOAuthLoginClient(Of T),
                                                     ByVal onTokenRetrievedDelegate As Action(Of T),
                                                     ByVal ct As Threading.CancellationToken) As Task(Of T)
        Dim Context As HttpListenerContext = Nothing
        ct.ThrowIfCancellationRequested()
        ' The listener starts before the browser opens, so the redirect cannot arrive before
        ' anything is listening.
        Using listener = StartListener(client.LoginCallback)
            'Open a browser page to stablish the listener
            Try
                client.LoginUri.Start()
            Catch ex As Exception
                Throw New SydadexException(Language.Literals.FailedToOpenSignInPage, ex, False)
            End Try
            'Wait for token
            Dim ctReg = ct.Register(AddressOf listener.Stop)
            ' Cancelling stops the listener, which makes GetContextAsync fail. The filter below
            ' turns that failure into an OperationCanceledException instead of a sign-in error.
            Try
                Context = Await listener.GetContextAsync.PreventDeadLocks
            Catch ex As Exception When ct.IsCancellationRequested
                ct.ThrowIfCancellationRequested()
            Catch ex As Exception
                Throw New SydadexException(Language.Literals.FailedToGetSignInResponse)
            Finally
                ctReg.Dispose()
            End Try
            ' If the redirect lacks the code parameter, Nothing is passed on to
            ' GetTokenFromCodeAsync.
            Dim AuthCode As String = Context.Request.QueryString.Get(client.SuccessLoginCodeParamName)

            Dim resultToken As T = Nothing
            Try
                resultToken = Await client.GetTokenFromCodeAsync(AuthCode)
                ' An exception from the delegate is caught below and reported as a token error.
                If resultToken IsNot Nothing AndAlso onTokenRetrievedDelegate IsNot Nothing Then onTokenRetrievedDelegate(resultToken)
            Catch ex As Exception When ct.IsCancellationRequested
                ' Visual Basic does not allow Await inside a Catch block, so the page is written
                ' synchronously. Either way, the browser gets a page before the exception leaves.
                WriteResponse(Context.Response, Language.Literals._Error, Language.Literals.ActionCanceledByTheUser).Wait()
                ct.ThrowIfCancellationRequested()
                Throw
            Catch ex As Exception
                ' The exception text is encoded because it is inserted into HTML.
                WriteResponse(Context.Response, Language.Literals._Error, WebUtility.HtmlEncode(ex.Message)).Wait()
                Throw New SydadexException(Language.Literals.ThereWasAnErrorGettingTheLoginToken)
            End Try
            'Notify Client
            Await WriteResponse(Context.Response, Language.Literals.ExclamationWelcome, Language.Literals.ExclamationWelcome)
            Return resultToken
        End Using
    End Function

    ''' <summary> Writes the specified <paramref name="title"/> and <paramref name="message"/> on the specified <paramref name="response"/> </summary>
    Private Shared Async Function WriteResponse(ByVal response As HttpListenerResponse, ByVal title As String, ByVal message As String) As Task
        Dim pageText = CommonResources.AuthRedirectPage.ToString
        pageText = pageText.Replace("{Title}".NoTranslate, title)
        pageText = pageText.Replace("{Message}".NoTranslate, message)
        pageText = pageText.Replace("{EndMessage}".NoTranslate, Language.Literals.YouMayNowCloseThisWindow)

        Dim outputStream = response.OutputStream
        ' ContentLength64 must count bytes, not characters. For example, "é" is one character but
        ' two UTF-8 bytes.
        Dim bytes = Encoding.UTF8.GetBytes(pageText)
        response.ContentType = MimeType.Html.DescriptionAttribute
        response.ContentLength64 = bytes.Length
        ' A fixed length with keep-alive off means the connection closes once the page is sent.
        response.SendChunked = False
        response.KeepAlive = False
        Await outputStream.WriteAsync(bytes, 0, bytes.Length).ConfigureAwait(False)
        Await outputStream.FlushAsync.ConfigureAwait(False)
        outputStream.Close()
        response.Close()
    End Function

    ''' <summary> Starts a Logout flow within a HttpListener server using the specified <paramref name="client"/> </summary>
    Public Shared Async Function Logout(ByVal client As IOAuthLogoutClient) As Task
        Dim context As HttpListenerContext = Nothing
        Using listener = StartListener(client.LogoutCallback)
            'Open a browser page to safely close the listener
            Try
                client.LogoutUri.Start()
            Catch ex As Exception
                Throw New SydadexException(Language.Literals.FailedToOpenSignOutPage, ex, False)
            End Try

            ' Logout waits at most 3000 ms for the redirect. After that the listener is stopped,
            ' and the wait fails as a sign-out error.
            Dim ct As New Threading.CancellationTokenSource(3000)
            Using ctReg = ct.Token.Register(AddressOf listener.Stop)
                Try
                    context = Await listener.GetContextAsync.PreventDeadLocks
                Catch ex As Exception
                    Throw New SydadexException(Language.Literals.FailedToGetSignOutResponse)
                End Try
            End Using

            Await WriteResponse(context.Response, Language.Literals.SessionClosed, Language.Literals.ExclamationSeeYou)
        End Using
    End Function
End Class
