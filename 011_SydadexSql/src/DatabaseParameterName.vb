''' <summary>
''' One-part database parameter name, stored and rendered by SimpleName.
''' </summary>
Class DatabaseParameterName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

End Class
