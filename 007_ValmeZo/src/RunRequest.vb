''' <summary>
''' Request body naming the assistant that should run a thread.
''' </summary>
Friend Class RunRequest

    Public Property assistant_id As String

End Class
