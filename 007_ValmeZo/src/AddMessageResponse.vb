''' <summary>
''' Reply to adding a message, with message, assistant and thread ids.
''' </summary>
Friend Class AddMessageResponse

    Public Property Id As String
    Public Property Assistant_id As String
    Public Property Thread_id As String

End Class
