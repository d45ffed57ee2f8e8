Imports System.Net.Mail

''' <summary>
''' Represents the point of access to the client-side system mail management.
''' Allows to manage all the messages that are sent and received by the system
''' as well as to create automated replies and filters.
''' </summary>
Public Interface ISystemMail
    ''' <summary>
    ''' Creates a message and sends it to the Suport user of Sydadex
    ''' </summary>
    ''' <param name="subject">The message subject</param>
    ''' <param name="body">The message body</param>
    ''' <param name="ex">An optional exception that is attached to the messages as an XML file</param>
    Sub TrySendMessageSydadex(subject As String, body As String, Optional ex As Exception = Nothing)

    ''' <summary>
    ''' Sends a message asynchronously (i.e., without waiting for a response). 
    ''' If the message fails, no exception will be thrown.  
    ''' </summary>
    ''' <param name="message">The message to send.</param>
    Sub SendEmail(message As MailMessage, Optional key As IAmazonKey = Nothing) 'Async
End Interface
