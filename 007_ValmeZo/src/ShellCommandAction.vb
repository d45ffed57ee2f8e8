' Defines engine actions that send email and one that runs an external program. SendMailAction
' builds a single message from evaluated expressions and passes it to the shared SendMail.
' SendMail skips delivery in testing mode, uses the configured account's SMTP client when that
' account is valid, and otherwise uses the system mail sender. SendMailDistributionListAction runs
' a query, builds one message per returned row and sends each through the same SendMail.
' SendMarkdownMailAction runs an optional preprocessing action before sending a mail built from a
' file. ShellCommandAction starts a process, logs its output and fails when the exit code differs
' from the expected one.
Imports System.IO
Imports Sydadex.Sql

<SDL("SEND MAIL"), Category("Utilidades")>
Public Class SendMailAction : Inherits EngineAction : Implements HiddenFeature

    Public Property Enabled As IExpression(Of Boolean)
    Public Property Subject As IExpression(Of String)

    <ObsoleteName("ToAddreses")> Public Property ToAddresses As IEnumerable(Of String)
    <ObsoleteName("CcAddreses")> Public Property CcAddresses As IEnumerable(Of String)
    <ObsoleteName("BccAddreses")> Public Property BccAddresses As IEnumerable(Of String)

    Public Property Content As IExpression(Of String)
    Public Property Attachments As IEnumerable(Of String)
    <NoSerialize> Public Property SentMessage As System.Net.Mail.MailMessage

    Public Overrides Sub Invoke(ByVal engine As EngineContext)

        ' A missing Enabled expression counts as enabled; only an expression that evaluates to
        ' False skips the send.
        If Enabled Is Nothing OrElse Enabled.Evaluate(engine) Then
            Dim accounts = Config.Common.MailAccount
            ' With no mail account configured, From stays Nothing and the message sender is left
            ' unset.
            Dim From = If(accounts Is Nothing, Nothing, accounts.FromMailAdress(engine))

            Dim Item As System.Net.Mail.MailMessage = MailMessage(engine, From)

            ' Keeps the message returned by SendMail, including in testing mode when nothing was
            ' delivered; the property is excluded from serialization.
            Me.SentMessage = SendMail(accounts, Item, Logger)
        End If

    End Sub

    ''' <summary>
    ''' Shared so the distribution-list action can reuse it, and it returns the same message it was
    ''' given. Only SmtpException is caught and rewrapped; other exceptions pass through unchanged.
    ''' </summary>
    Friend Shared Function SendMail(ByVal mailAccount As MailConfiguration, ByVal mailMessage As System.Net.Mail.MailMessage, logger As Logger) As System.Net.Mail.MailMessage

        Try

            ' The testing check comes first, so in testing neither the account nor the system mail
            ' sender is touched.
            If CurrentDomain.IsTesting Then
                logger.WriteLine(Language.Literals.EmailNotSendedParenthesesBecauseIsTesting)
                Return mailMessage
            End If

            ' An account that is missing or not valid falls back to the system mail sender instead
            ' of failing.
            If Not mailAccount Is Nothing AndAlso mailAccount.IsValid Then
                Dim Client = mailAccount.SmtpClient
                Client.Send(mailMessage)
                logger.WriteLine(Language.Literals.EmailSended)

            Else
                'El mail se envía por la cuenta de sistema, parametrizada en System.Config
                Statics.SystemMail.SendEmail(mailMessage)
                logger.WriteLine(Language.Literals.EmailSended)

            End If

            Return mailMessage

        Catch ex As System.Net.Mail.SmtpException
            ' Prefers the inner exception when there is one, so both the reported message and the
            ' wrapped exception come from it.
            Dim MyError = If(ex.InnerException Is Nothing, ex, ex.InnerException)
            Throw New CronoException(String.Format(Language.Literals.ErrorWhileSendingEmailParameterBetweenParentheses_, MyError.Message), MyError)
        End Try
    End Function

    Friend Function MailMessage(ByVal engine As EngineContext, ByVal fromAddress As System.Net.Mail.MailAddress) As System.Net.Mail.MailMessage

        ' Subject is evaluated without a null check, so it must be set, while a missing Content
        ' gives a Nothing body.
        Dim Item As New System.Net.Mail.MailMessage() With {
            .Subject = Me.Subject.Evaluate(engine),
            .IsBodyHtml = False,
            .Body = Me.Content?.Evaluate(engine)
        }

        ' Each attachment name is resolved to a file location through the engine before it is
        ' attached; a missing list attaches nothing.
        For Each file As String In Me.Attachments.EmptyIfNull
            Dim FileLocation = Me.GetFileLocation(file, engine)
            Item.AddAttachment(FileLocation)
        Next

        ' Each recipient list is optional, and every string in a present list is converted to a
        ' mail address.
        If Not Me.ToAddresses Is Nothing Then
            Me.ToAddresses.ToList.ForEach(Sub(s) Item.To.Add(s.ToMailAddress))
        End If
        If Not Me.CcAddresses Is Nothing Then
            Me.CcAddresses.ToList.ForEach(Sub(s) Item.CC.Add(s.ToMailAddress))
        End If
        If Not Me.BccAddresses Is Nothing Then
            Me.BccAddresses.ToList.ForEach(Sub(s) Item.Bcc.Add(s.ToMailAddress))
        End If

        If Not fromAddress Is Nothing Then
            Item.From = fromAddress
        End If

        Return Item
    End Function


    Public Overrides Function ToString() As String
        Return Language.Literals.SendMail
    End Function

End Class

<SDL("SEND DISTRIBUTION LIST"), Category("Utilidades")>
Public Class SendMailDistributionListAction : Inherits EngineAction : Implements HiddenFeature

    Public Property Query As IQueryStatement
    Public Property From As IExpression(Of String)
    Public Property Subject As IExpression(Of String)
    Public Property [To] As IExpression(Of String)
    Public Property Cc As IExpression(Of String)
    Public Property Bcc As IExpression(Of String)
    Public Property Body As IExpression(Of String)
    Public Property Attachment As IExpression(Of String)

    Public Overrides Sub Invoke(engine As EngineContext)

        ' All messages are built before any is sent, so a row missing Body, Subject or To stops
        ' the action before the first mail goes out.
        Dim Messages = (From row In engine.Connection.ExecuteQuery(Me.Query, engine).DataRows
                        Select CreateMail(row, engine)).ToList

        Dim Account = Config.Common.MailAccount
        ' Every message uses the same configured account, and an SMTP failure on one message stops
        ' the remaining sends.
        For Each Message In Messages
            SendMailAction.SendMail(Account, Message, Logger)
        Next

    End Sub

    ''' <summary>
    ''' The new context holds only the row's columns as variables, so the expressions see row values
    ''' rather than the parent's variables. The parent context is used only to resolve the
    ''' attachment location.
    ''' </summary>
    Public Function CreateMail(row As DataRow, parentEngine As EngineContext) As System.Net.Mail.MailMessage

        Dim engine As New EngineContext
        engine.AddVariables(row.ToExpressionDictionary)

        Dim From = Me.From?.Evaluate(engine)?.ToMailAddress
        Dim Subject = Me.Subject?.Evaluate(engine)
        Dim Body = Me.Body?.Evaluate(engine)
        Dim [To] = Me.To?.Evaluate(engine)?.ToMailAddresses
        Dim Cc = Me.Cc?.Evaluate(engine)?.ToMailAddresses
        Dim Bcc = Me.Bcc?.Evaluate(engine)?.ToMailAddresses

        Dim FileLocation = Me.Attachment?.Evaluate(engine)?.ToFileLocation(parentEngine).VerifyExistence()

        Dim literal As String = Language.Literals.ItIsNeededToSpecifyAValueForParameterBetweenQuotes

        ' Body, Subject and To are required, while From, Cc, Bcc and the attachment are optional.
        ' Each error names the missing parameter.
        If Body Is Nothing Then Throw New CronoException(String.Format(literal, "Body"))
        If Subject Is Nothing Then Throw New CronoException(String.Format(literal, "Subject"))
        If [To] Is Nothing Then Throw New CronoException(String.Format(literal, "To"))

        Dim mailMessage = New System.Net.Mail.MailMessage With {
            .Subject = Subject, .IsBodyHtml = False, .Body = Body
        }
        mailMessage.To.AddRange([To].EmptyIfNull)
        ' Cc and Bcc are Nothing when their expressions are not set, so EmptyIfNull keeps AddRange
        ' from failing.
        mailMessage.CC.AddRange(Cc.EmptyIfNull)
        mailMessage.Bcc.AddRange(Bcc.EmptyIfNull)

        If Not FileLocation Is Nothing Then mailMessage.AddAttachment(FileLocation)
        If Not From Is Nothing Then mailMessage.From = From

        Return mailMessage

    End Function

End Class


Public Class SendMarkdownMailAction : Inherits EngineAction

    Public Property Condition As IExpression(Of Boolean)

    Public ReadOnly Property File As FileLocation

    Public Sub New(fileInfo As FileInfo)
        Me.New(fileInfo.ToFileLocation)
    End Sub

    Public Sub New(location As FileLocation)
        Me.File = location
        ' The condition is read once, at construction, from the file's "Condition" value and
        ' deserialized as an expression. Later edits to the file do not change it.
        Condition = File.YamlValue(Of String)(NameOf(Condition))?.CronoDeserialize(Of IExpression(Of Boolean))
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' With no condition the sub-actions always run; otherwise a False result only writes a
        ' notice.
        If Condition Is Nothing OrElse Condition.Evaluate(engine) Then
            Me.SubActions.Execute(engine)
        Else
            engine.WriteText(Language.Literals.TheExecutionConditionIsNotMet)
        End If
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            ' Recomputed on every read by parsing the file's "To" value.
            Dim addressList = File.YamlValue(Of String)(NameOf(System.Net.Mail.MailMessage.To)).ToMailAddresses
            Dim address = addressList.Select(Function(c) c.Address).JoinComma
            Return String.Format(Language.Literals.SendMailToParameter, address)
        End Get
    End Property


    Private Sub SendMail(engine As EngineContext)
        ' The message is disposed as soon as the send finishes, even if sending throws. Success is
        ' logged only after the send returns.
        Using Message = Me.File.MarkdownMail(engine)
            Message.SendMail()
        End Using
        Me.Logger.WriteSuccess(Language.Literals.EmailSended)
    End Sub

    ''' <summary>
    ''' The order of the yields puts the optional preprocessing action before the send task, so it
    ''' runs before the mail is built.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)

        Dim Code = Me.File.YamlValue(Of String)("PreprocessCode")
        If Code IsNot Nothing Then
            ' Strips backtick characters from both ends before deserializing, so "`code`" becomes
            ' "code".
            Code = Code.Trim("`"c)
            Yield Code.CronoDeserialize(Of EngineAction)
        End If

        Yield New TaskAction(AddressOf SendMail, Language.Literals.SendMail)

    End Function

End Class


<SDL("SHELL COMMAND"), Category("Sistema")>
Public Class ShellCommandAction
    Inherits EngineAction : Implements IHasDataProperty : Implements HiddenFeature

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a per-row copy in which each setting comes from the row column when present and from
    ''' the parent otherwise. Data is not copied, so the copy runs its executable instead of
    ''' delegating again.
    ''' </summary>
    Public Sub New(parent As ShellCommandAction, row As DataRow)
        Me.Arguments = parent.Arguments
        If row.ContainsColumn("Arguments") Then
            ' A column that is present but null gives Nothing arguments, not the parent's
            ' arguments.
            Me.Arguments = row.GetColumnValue(Of String)("Arguments")?.SplitArguments
        End If

        Me.Executable = parent.Executable
        If row.ContainsColumn("Executable") Then
            Me.Executable = row.GetColumnValue(Of String)("Executable")?.FindFileInfo
        End If

        Me.Description = row.GetValueIfExistsColumn(Of String)("Description", parent.Description)
        ' The value passes through a string, so a column "3" gives 3 and the parent's 0
        ' round-trips as "0".
        Me.ExpectedExitCode = CInt(row.GetValueIfExistsColumn(Of String)("ExpectedExitCode", CStr(parent.ExpectedExitCode)))
        Me.ParallelExecution = row.GetValueIfExistsColumn(Of Boolean)("ParallelExecution", parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(Of Integer)("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    Public Property Description As String

    Public Property Executable As FileInfo

    Public Property Arguments As IEnumerable(Of String)

    Public Property ExpectedExitCode As Integer = 0
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    ''' <summary>
    ''' Null and empty arguments are dropped, and the rest are quoted and joined with spaces. A
    ''' Nothing list gives Nothing.
    ''' </summary>
    Public Function ExecutionArgument() As String
        Return Arguments?.SkipNulls.SkipEmpties.Select(Function(arg) arg.QuoteConsoleArgument).JoinSpace
    End Function

    Public Overrides Sub Invoke(ByVal engine As EngineContext)

        ' With a Data query the action does not run the executable itself and hands over to
        ' per-row execution.
        If Not Data Is Nothing Then
            Me.ExecuteDataActions(engine)
            Exit Sub
        End If

        If Not Executable.ExistsNow Then Throw New FileNotFoundException(Executable?.FullName)

        Dim proc As New Process
        ' Shell execution must be off to redirect output and to start the file directly.
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True
        ' Only standard output is redirected; standard error is not captured here.
        proc.StartInfo.RedirectStandardError = False
        proc.StartInfo.CreateNoWindow = True

        proc.StartInfo.FileName = Executable.FullName
        proc.StartInfo.Arguments = Me.ExecutionArgument
        Me.Logger.WriteImportantInfo($"""{Executable.FullName}"" {Me.ExecutionArgument}")

        proc.Start()

        ' Output is read to the end before waiting, which avoids a deadlock when the child fills
        ' the output pipe.
        Dim Line As String = proc.StandardOutput.ReadLine
        While Not Line Is Nothing
            Me.Logger.WriteLine(Line)
            Line = proc.StandardOutput.ReadLine
        End While

        proc.WaitForExit()
        engine.WriteText($"Process exit code: {proc.ExitCode}".NoTranslate)

        ' Requires an exact match, so with ExpectedExitCode 0 an exit code of 1 throws and reports
        ' code 1.
        If Me.ExpectedExitCode = proc.ExitCode Then
            Me.Logger.WriteImportantInfo(Language.Literals.ExecutionComplete)

        Else
            Throw New CronoException(String.Format(Language.Literals.AnErrorOccurredDuringExecutionParenthesesExitCodeParameter, proc.ExitCode))

        End If

    End Sub

    Public Overrides Function ToString() As String
        If Me.Description Is Nothing Then
            Return MyBase.ToString
        End If

        Return String.Format("{0}: {1}", MyBase.ToString, Me.Description)
    End Function

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            If Not Me.Description Is Nothing Then
                Return Me.Description
            End If

            Dim Words As New List(Of String)
            Words.AddIfNotNull(Me.Executable?.Name)
            Words.AddIfNotNull(Me.ExecutionArgument())

            ' Falls back to the base description when the name and arguments are both missing or
            ' empty.
            Return Words.JoinSpace.NullIfEmpty.IfIsNull(MyBase.ShortDescription)
        End Get
    End Property

End Class
