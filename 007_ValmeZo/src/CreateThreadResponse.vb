''' <summary>
''' Reply to thread creation; CreateThread reads only Id from it.
''' </summary>
Friend Class CreateThreadResponse

    Public Property Id As String

End Class
