''' <summary>
''' One-part constraint name, stored and rendered by SimpleName's rules.
''' </summary>
Class ConstraintName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

End Class
