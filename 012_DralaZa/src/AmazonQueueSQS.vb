' Wraps one SQS queue, fixed at construction, for sending text, receiving a single message and
' deleting a received message. Every call blocks on the SDK's async method through Result. A
' message from GetMessage is removed by passing it to Delete, which uses its ReceiptHandle.
Imports Amazon.SQS
Imports Amazon
Imports ValmeZo
Imports Sydadex.Sql

Public Class AmazonQueueSQS
    Public ReadOnly ServiceUrl As Uri

    Public Property Credentials As Amazon.Runtime.AWSCredentials

    Public Sub New(url As Uri, key As AmazonKey)
        ServiceUrl = url
        ' A missing key falls back to anonymous credentials.
        If key Is Nothing Then
            Credentials = New Amazon.Runtime.AnonymousAWSCredentials()
        Else
            Credentials = key.Credentials
        End If
        ' The client's region is taken from the queue URL through AmazonRegionEndpoint.
        Client = New AmazonSQSClient(Credentials, ServiceUrl.AmazonRegionEndpoint)
    End Sub

    Public Sub New(url As Uri)
        MyClass.New(url, Nothing)
    End Sub

    Private Client As AmazonSQSClient

    Public Function EnqueueText(message As String) As Net.HttpStatusCode
        ' The text goes through RemoveInvalidSQS before it is sent, so the queued body may differ
        ' from the input.
        Dim sqsMsg = message.RemoveInvalidSQS
        Dim reqMessage = New Model.SendMessageRequest(ServiceUrl.ToString, sqsMsg)
        Return Client.SendMessageAsync(reqMessage).Result.HttpStatusCode
    End Function

    Public Function Enqueue(Of T)(message As T) As Net.HttpStatusCode
        Return EnqueueText(ExtensionesDeObject_Sql.SydadexSerialize(message))
    End Function

    Public Function GetMessage() As Model.Message
        Dim request As New Model.ReceiveMessageRequest
        request.MaxNumberOfMessages = 1
        request.QueueUrl = ServiceUrl.ToString
        Dim response = Client.ReceiveMessageAsync(request).Result
        ' At most one message is requested. The result is Nothing when nothing arrives or Messages
        ' is null.
        Return response.Messages?.SingleOrDefault
    End Function

    Public Function Delete(msg As Model.Message) As Net.HttpStatusCode
        Dim request As New Model.DeleteMessageRequest
        request.QueueUrl = ServiceUrl.ToString
        request.ReceiptHandle = msg.ReceiptHandle
        Return Client.DeleteMessageAsync(request).Result.HttpStatusCode
    End Function

End Class
