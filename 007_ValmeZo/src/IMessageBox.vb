''' <summary>
''' Shows a message, or asks a question and returns the answer.
''' </summary>
Public Interface IMessageBox

    Sub Message(msg As Message)
    Function Question(msg As Message) As QuestionResult

End Interface
