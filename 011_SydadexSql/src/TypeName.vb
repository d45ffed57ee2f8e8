' Type name lowercased on construction and written back by Code without any bracketing.
Partial Public Class TypeName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre.ToLowerInvariant)
    End Sub

    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Return Name
    End Function
End Class
