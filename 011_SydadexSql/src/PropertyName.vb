''' <summary>
''' One-part property name relying wholly on SimpleName storage and rendering.
''' </summary>
Class PropertyName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

End Class
