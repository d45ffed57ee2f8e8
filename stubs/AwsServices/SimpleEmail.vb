' Stand-in (stubs/AwsServices): not the AWS SDK. SES client over the query protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.SimpleEmail.Model

Namespace Amazon.SimpleEmail

    Public Class AmazonSimpleEmailServiceConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonSimpleEmailServiceClient
        Inherits StandInServiceClient

        Private Const Version As String = "2010-12-01"

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonSimpleEmailServiceConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonSimpleEmailServiceConfig)
            MyBase.New(credentials, config, "ses", "email")
        End Sub

        Public Async Function SendEmailAsync(request As SendEmailRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of SendEmailResponse)
            Dim p As New List(Of KeyValuePair(Of String, String)) From {KV("Source", request.Source)}
            AddList(p, "Destination.ToAddresses", request.Destination?.ToAddresses)
            AddList(p, "Destination.CcAddresses", request.Destination?.CcAddresses)
            AddList(p, "Destination.BccAddresses", request.Destination?.BccAddresses)
            AddList(p, "ReplyToAddresses", request.ReplyToAddresses)
            p.Add(KV("Message.Subject.Data", request.Message?.Subject?.Data))
            p.Add(KV("Message.Body.Html.Data", request.Message?.Body?.Html?.Data))
            p.Add(KV("Message.Body.Text.Data", request.Message?.Body?.Text?.Data))
            Dim r = Await QueryAsync("SendEmail", Version, p, ct)
            Return New SendEmailResponse With {.MessageId = Val(r, "MessageId")}
        End Function

        Private Shared Sub AddList(p As List(Of KeyValuePair(Of String, String)), name As String, values As List(Of String))
            If values Is Nothing Then Return
            For i = 0 To values.Count - 1
                p.Add(KV($"{name}.member.{i + 1}", values(i)))
            Next
        End Sub

    End Class

End Namespace

Namespace Amazon.SimpleEmail.Model

    Public Class SendEmailRequest
        Public Property Source As String
        Public Property Destination As Destination
        Public Property ReplyToAddresses As List(Of String)
        Public Property Message As Message
    End Class

    Public Class Destination
        Public Property ToAddresses As List(Of String)
        Public Property CcAddresses As List(Of String)
        Public Property BccAddresses As List(Of String)
    End Class

    Public Class Message
        Public Property Subject As Content
        Public Property Body As Body
    End Class

    Public Class Body
        Public Property Html As Content
        Public Property Text As Content
    End Class

    ''' <summary>
    ''' Content has only Data here, so a charset is never sent. The SDK's Content also has Charset,
    ''' which it sends as a separate parameter beside Data.
    ''' </summary>
    Public Class Content
        Public Property Data As String
    End Class

    Public Class SendEmailResponse
        Public Property MessageId As String
    End Class

End Namespace
