Imports System.Net.Mail
Imports Amazon.Runtime
Imports Amazon.SimpleEmail
Imports Amazon.SimpleEmail.Model
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>The job's closing action, as the engine starts and ends it.</summary>
Public Interface IJobFinalAction
    Sub JobStarted(engine As EngineContext)
    ReadOnly Property NorterenKey As String
    Property NorterenEventId As String
    Sub SaveInNorteren(engine As EngineContext)
    Property IssueUrl As Uri
    Sub CreateGithubIssue(engine As EngineContext)
End Interface

Public Interface IGoogleCalendarEvent
    Property Id As String
    Property Title As String
    Property Description As String
    Property StartDate As Date
    Property EndDate As Date?
    Property Success As Boolean
End Interface

''' <summary>State of a job event in the calendar.</summary>
Public Enum ActionStatus
    Waiting
    Cancelled
End Enum

''' <summary>Error answered as JSON by a service: its fields, and the message among them.</summary>
Public Class JsonExceptionMessage
    Public ReadOnly Property Values As ObjectDictionary

    Public Sub New(values As ObjectDictionary)
        Me.Values = values
    End Sub

    Public ReadOnly Property Message As String
        Get
            Return CStr(CObj(Values)("Message"))
        End Get
    End Property

    Public Shared Widening Operator CType(values As ObjectDictionary) As JsonExceptionMessage
        Return New JsonExceptionMessage(values)
    End Operator
End Class

''' <summary>Licence record kept by the licence store, by the MD5 of its key.</summary>
Public Interface ILicenceInformation
    Property LicenceKey As String
End Interface

''' <summary>Log of one BACKUP AMAZON RDS run.</summary>
Public Class SqlServerBackupInfo
    Public Property Server As String
    Public Property [Date] As Date = Date.Now
    Public Property Backups As New List(Of BackupAmazonRdsDatabaseAction)

    Public Sub New(ds As IDataSource)
        Server = ds?.ToString
    End Sub
End Class

''' <summary>An AWS access key (or anonymous access) as set in the program.</summary>
Public Class AmazonKey
    Implements IAmazonKey

    Public Property Name As String Implements IAmazonCredentials.Name
    Public Property UseAnonymousAccess As Boolean Implements IAmazonKey.UseAnonymousAccess
    Public Property AccessKey As String Implements IAmazonKey.AccessKey
    Public Property SecretKey As String Implements IAmazonKey.SecretKey

    Public Shared Function CredentialsOf(key As IAmazonKey) As AWSCredentials
        If key Is Nothing Then Return Amazon.Runtime.Credentials.DefaultAWSCredentialsIdentityResolver.GetCredentials()
        If key.UseAnonymousAccess Then Return New AnonymousAWSCredentials
        Return New BasicAWSCredentials(key.AccessKey, key.SecretKey)
    End Function

    Public ReadOnly Property Credentials As AWSCredentials
        Get
            Return CredentialsOf(Me)
        End Get
    End Property
End Class

''' <summary>
''' The program's mail (ISystemMail, created by the lower layers): sent through Amazon SES, from
''' and to the configured mail account when nothing else is given.
''' </summary>
Public Class AwsAmazon
    Implements ISystemMail

    Public Sub TrySendMessageSydadex(subject As String, body As String, Optional ex As Exception = Nothing) Implements ISystemMail.TrySendMessageSydadex
        TrySendMessageCrono(subject, body, ex)
    End Sub

    Public Sub SendEmail(message As MailMessage, Optional key As IAmazonKey = Nothing) Implements ISystemMail.SendEmail
        SesMail.SendSesMail(message, key)
    End Sub

    ''' <summary>Mails the administrator (the configured account); a failure is only traced.</summary>
    Public Shared Sub TrySendMailToAdmin(subject As String, body As String)
        Try
            Dim admin = Config.Common.MailAccount?.FromAddress
            If String.IsNullOrEmpty(admin) Then Return
            Using message As New MailMessage(admin, admin, subject, body)
                SesMail.SendSesMail(message)
            End Using
        Catch e As Exception
            Trace.TraceWarning($"Mail to the administrator not sent: {e.Message}")
        End Try
    End Sub

    Public Shared Sub TrySendMessageCrono(subject As String, body As String, Optional ex As Exception = Nothing)
        TrySendMailToAdmin(subject, If(ex Is Nothing, body, $"{body}{vbCrLf}{vbCrLf}{ex}"))
    End Sub
End Class

Public Module SesMail

    ''' <summary>Sends the message with Amazon SES (sender: its From, else the configured account).</summary>
    Public Sub SendSesMail(message As MailMessage, Optional key As IAmazonKey = Nothing)
        Dim client As New AmazonClient With {.Credentials = AmazonKey.CredentialsOf(key)}
        Dim source = If(message.From?.ToString, Config.Common.MailAccount?.FromAddress)
        Dim req As New SendEmailRequest With {
            .Source = source,
            .Destination = New Destination With {
                .ToAddresses = message.To.Select(Function(a) a.ToString).ToList,
                .CcAddresses = message.CC.Select(Function(a) a.ToString).ToList,
                .BccAddresses = message.Bcc.Select(Function(a) a.ToString).ToList},
            .ReplyToAddresses = message.ReplyToList.Select(Function(a) a.ToString).ToList,
            .Message = New Amazon.SimpleEmail.Model.Message With {
                .Subject = New Content With {.Data = message.Subject},
                .Body = If(message.IsBodyHtml,
                           New Body With {.Html = New Content With {.Data = message.Body}},
                           New Body With {.Text = New Content With {.Data = message.Body}})}}
        Using ses As New AmazonSimpleEmailServiceClient(client.Credentials, client.Configure(New AmazonSimpleEmailServiceConfig, True))
            ses.SendEmailAsync(req).GetAwaiter.GetResult()
        End Using
    End Sub

End Module

''' <summary>A named profile of the AWS credentials store (the SDK's shared credentials file) and its region, as the options set it.</summary>
Public Class AmazonProfile
    Implements IAmazonProfile

    Public Property Name As String Implements IAmazonCredentials.Name
    Public Property Region As String Implements IAmazonProfile.Region
End Class

''' <summary>The profiles of the AWS credentials store (the SDK's shared credentials file, ~/.aws/credentials).</summary>
Public Module AmazonProfiles

    ''' <summary>Writes the profile (replacing one of the same name) with its keys and region.</summary>
    Public Sub RegisterProfile(name As String, accessKey As String, secretKey As String, region As Amazon.RegionEndpoint)
        Dim profile As New CredentialManagement.CredentialProfile(name, New CredentialManagement.CredentialProfileOptions With {.AccessKey = accessKey, .SecretKey = secretKey}) With {.Region = region}
        Call New CredentialManagement.SharedCredentialsFile().RegisterProfile(profile)
    End Sub

    ''' <summary>The AWS region of that system name (eu-west-1...).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToRegionEndpoint(systemName As String) As Amazon.RegionEndpoint
        Return Amazon.RegionEndpoint.GetBySystemName(systemName)
    End Function

End Module
