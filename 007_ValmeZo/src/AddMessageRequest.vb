''' <summary>
''' Request body for adding a message, holding a role and content items.
''' </summary>
Friend Class AddMessageRequest

    Public Property role As String
    Public Property content As Object()

End Class
