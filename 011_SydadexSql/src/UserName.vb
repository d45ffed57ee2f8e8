''' <summary>
''' A single-part user name. Outer brackets are removed when it is constructed.
''' </summary>
Class UserName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

End Class
