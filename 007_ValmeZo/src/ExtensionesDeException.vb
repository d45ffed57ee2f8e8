' Turns exceptions into the text, logs, HTTP status codes and HTML blocks the application shows or
' returns. Most helpers first go to RelevantException and work on that exception, so wrapper
' exceptions do not change the result. Error codes, error info, additional info and the
' inner-message flag come only from CronoException. Other exceptions fall back to their plain
' Message or to fixed status mappings. ExcepcionSilenciosa and LogException handle reporting, and
' both end in a YAML log file under the exceptions directory.
Imports System.Data.Common
Imports System.Net
Imports System.Net.Http
Imports System.Reflection
Imports System.Xml.Linq
Public Module ExtensionesDeException
    ''' <summary>
    ''' CSS class put on the div built by XElementMessage, so pages can style error blocks.
    ''' </summary>
    Public Const ErrorClassName = "error-message"

    <Runtime.CompilerServices.Extension>
    Public Sub ExcepcionSilenciosa(ex As Exception)
        ' Writes to the console, to the session information and to the log file, in that order. A
        ' failure in any step is swallowed, so this call never throws.
        Try
            ConsoleOutput.WriteLineError(ex.Message)
            SessionInformation.Add(ex.Message)
            ex.LogException
        Catch ex2 As Exception
            'nothing we can do
        End Try
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function MessageWithCode(ex As Exception) As String
        ' Only a CronoException with a code gets a prefix. For example, code 42 and message
        ' "Timeout" give "error 42: Timeout". Any other exception returns its Message unchanged.
        Dim code = ex.TryCast(Of CronoException)?.Code
        If code IsNot Nothing Then
            Return $"error {code}: {ex.Message}".NoTranslate
        End If
        Return ex.Message
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ErrorInfo(ex As Exception) As ErrorInfo
        Return ex.TryCast(Of CronoException)?.ErrorInfo
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function FullMessageWithErrorInfo(ex As Exception) As String
        Dim sugg = ex.ErrorInfo()
        If sugg Is Nothing Then
            Return ex.FullMessage
        Else
            ' The result is the error info markdown, a blank line, 40 dashes, a blank line, and
            ' then the full message.
            Return $"{sugg.Markdown.TrimEnd}" & vbNewLine &
                   vbNewLine & New String("-", 40) & vbNewLine &
                   vbNewLine &
                   ex.FullMessage
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EfectiveMessage(ex As Exception) As String
        Dim msg As New Text.StringBuilder
        ' When another exception is the relevant one, its effective message replaces this one
        ' completely. Otherwise the message is built from this exception itself.
        If ex.RelevantException IsNot ex Then
            msg.AppendLine(ex.RelevantException.EfectiveMessage)
        Else
            If TypeOf ex Is CronoWebException Then
                msg.AppendLine(WebPageMessage(ex.Message))
            Else
                msg.AppendLine(ex.MessageWithCode)
            End If

            ' The inner message is added only when the CronoException asks for it, and it is
            ' resolved recursively the same way.
            If TypeOf ex Is CronoException AndAlso ex.Cast(Of CronoException).ShowInnerExceptionMessage Then
                msg.AppendLine()
                msg.AppendLine(ex.InnerException?.EfectiveMessage)
            End If
        End If

        ' Trimming the end removes the newline left by the last AppendLine, and the blank lines
        ' left when the inner exception is Nothing.
        Return msg.ToString.TrimEndWhitespaces
    End Function

    Private Function WebPageMessage(message As String) As String
        ' Only text whose first non-blank character is "<" counts as an HTML page. A null message
        ' gives a null condition, which If treats as False, so Nothing is returned unchanged.
        If message?.TrimStart.StartsWith("<") Then
            ' Only the title is kept, HTML-decoded and trimmed. For example, "<title>Bad &amp;
            ' Gateway</title>" gives " (Bad & Gateway)". Without a title the parameter is empty.
            Dim titleMatch = Text.RegularExpressions.Regex.Match(message, "<title[^>]*>(.*?)</title>", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
            Dim title = If(titleMatch.Success, $" ({WebUtility.HtmlDecode(titleMatch.Groups(1).Value).Trim})", "")
            Return String.Format(Common.Language.Literals.TheServerRespondsWithAWebPageParameterInsteadOfTheExpectedResponse, title)
        End If
        Return message
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function FullMessage(ex As Exception) As String
        Return New Message(ex).FullMessage
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function AdditionalInfo(ex As Exception) As String
        Dim msg As New Text.StringBuilder
        ' Walks the inner-exception chain from the outermost exception inward and collects each
        ' CronoException's additional info in that order. When nothing is found, NullIfEmpty gives
        ' Nothing.
        While ex IsNot Nothing
            Dim adit = ex.TryCast(Of CronoException)?.AdditionalInfo
            If adit IsNot Nothing Then
                msg.AppendLine(adit.AddCrLf)
            End If
            ex = ex.InnerException
        End While

        Return msg.ToString.TrimAllWhitespace.NullIfEmpty
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub LogException(ex As Exception)
        If ex Is Nothing Then Return

        ' The file name carries the current time, so each logged exception gets its own file. The
        ' log records the full message, device information and its own path.
        Dim fileFullName = SydadexDirectories.ExceptionsDirectory.Combine($"exception {Date.Now.ToValidFilename}.txt")
        Dim log As New LogYamlFile(ex.FullMessage)
        log.AddDeviceInformation()
        log.AddYamlValue("LogFile", fileFullName.FullName)
        log.Title = $"(EXCEPTION) {ex.Message}".NoTranslate
        log.SaveAndCommit(fileFullName)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ExceptionName(ex As Exception) As String
        Return ex.GetType.Name
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MessageAndName(ex As Exception) As String
        Return $"{ex.Message} ({ex.ExceptionName})"
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function HttpStatusCode(ex As Exception) As HttpStatusCode
        ' Other exceptions map to a fixed status. Anything not listed, including a WebException
        ' without an HTTP response, becomes 500.
        If ex.RelevantException IsNot ex Then Return ex.RelevantException.HttpStatusCode

        If TypeOf ex Is ApiException2 Then
            Return ex.Cast(Of ApiException2).StatusCode
        ElseIf TypeOf ex Is WebException Then
            Dim response = TryCast(ex.Cast(Of WebException).Response, HttpWebResponse)
            If response Is Nothing Then Return Net.HttpStatusCode.InternalServerError
            Return response.StatusCode
        ElseIf TypeOf ex Is UnauthorizedAccessException Then
            Return Net.HttpStatusCode.Unauthorized
        ElseIf TypeOf ex Is Collections.Generic.KeyNotFoundException Then
            Return Net.HttpStatusCode.NotFound
        ElseIf TypeOf ex Is AnonymousConnectionsNotAllowedException Then
            Return Net.HttpStatusCode.Unauthorized
        Else
            Return Net.HttpStatusCode.InternalServerError
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function HttpResponseMessage(exception As Exception) As HttpResponseMessage
        ' The JSON body and the status code both come from the relevant exception, so the client
        ' never sees the wrapper.
        Dim ex = exception.RelevantException
        Dim jsonExc = ExtensionesDeObject_Common.JsonSerialize(New ApiError(ex))
        Return ex.HttpStatusCode.ToJsonResponseMessage(jsonExc)
    End Function

    <System.Runtime.CompilerServices.Extension> Public Function XElementMessage(ex As System.Exception) As System.Xml.Linq.XElement
        Dim xMessage As New System.Xml.Linq.XElement("div")
        xMessage.AddClass(ErrorClassName)
        ' Only the relevant exception's message is shown, as a single paragraph.
        xMessage.AddElement("p").AddText(ex.RelevantException.Message)

        Return xMessage
    End Function

End Module
