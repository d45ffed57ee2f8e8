' The form <Content(GetType(X))> (DralaZa GET/POST: the action their body holds and the answer goes to).
Partial Public Class ContentAttribute

    Public Sub New()
    End Sub

    Public Sub New(contentType As Type)
        Me.ContentType = contentType
    End Sub

    ''' <summary>The type of the item the body holds; Nothing when it is not named.</summary>
    Public ReadOnly Property ContentType As Type

End Class
