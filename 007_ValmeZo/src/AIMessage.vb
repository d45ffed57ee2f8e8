''' <summary>
''' Represents a message in a conversation with an AI assistant.
''' </summary>
Public Class AIMessage
    Public Property Type As AIMessageType
    Public Property Content As String
    ''' <summary>
    ''' Only set for Html messages built from code; the two-argument constructor leaves it Nothing.
    ''' </summary>
    Public Property Script As String


    ''' <summary>
    ''' Represents a message sent in a conversation with an AI assistant.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Represents a message sent in a conversation with an AI assistant.
    ''' </summary>
    ''' <param name="content">The content of the message.</param>
    ''' <param name="type">The type of the message, as defined by the AIMessageType enum.</param>
    Public Sub New(content As String, type As AIMessageType)

        Me.Content = content
        Me.Type = type

    End Sub
End Class
