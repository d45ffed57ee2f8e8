''' <summary>
''' One-part variable name, stored and rendered by SimpleName's rules.
''' </summary>
Class VariableName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

End Class
