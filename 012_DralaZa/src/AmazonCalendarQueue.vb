' Sends objects to the calendar queue, serialized either with SydadexSerialize or as JSON, using
' the base class's unauthenticated queue client. The Try variants hand the send to AsyncTry, while
' EnsureEnqueue sends directly and turns a failed status into an exception.
Imports System.Net
Imports ValmeZo
Imports Sydadex.Sql

Public Class AmazonCalendarQueue
    Inherits AmazonQueueSQS
    Implements IAmazonCalendarQueue

    Public Sub New()
        MyBase.New(CalendarQueueUrl)
    End Sub

    Public Shared CalendarQueueUrl As Uri = "https://sqs.eu-west-1.amazonaws.com/123456789012/Calendar".ToUri

    Public Sub TryEnqueue(obj As Object) Implements IAmazonCalendarQueue.TryEnqueue
        ' Serialization runs here on the caller's thread, so only the send is wrapped by AsyncTry.
        Dim txt = SydadexConvert.SydadexSerialize(obj)
        AsyncTry(Sub() EnqueueText(txt))
    End Sub

    Public Sub TryJsonEnqueue(obj As Object) Implements IAmazonCalendarQueue.TryJsonEnqueue
        ' Unlike TryEnqueue, the JSON serialization happens inside the AsyncTry lambda.
        AsyncTry(Sub() JsonEnqueue(obj))
    End Sub

    Public Sub JsonEnqueue(obj As Object) Implements IAmazonCalendarQueue.JsonEnqueue
        Dim txt = JsonConverter.JsonSydadexSerialize(obj)
        EnqueueText(txt)
    End Sub

    Public Sub EnsureEnqueue(txt As String) Implements IAmazonCalendarQueue.EnsureEnqueue
        ' Throws WebException whenever the status code is not reported as successful.
        If Not EnqueueText(txt).IsSuccessStatusCode Then Throw New WebException
    End Sub

End Class
