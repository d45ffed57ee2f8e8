''' <summary>
''' One-part collation name; bracket stripping and rendering come from SimpleName.
''' </summary>
Class CollationName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

End Class
