''' <summary>
''' Hashes the argument's text with the SHA1 extension; Undefined passes through HashFunction
''' unchanged.
''' </summary>
<System.ComponentModel.Description("SHA1")>
Friend Class Sha1Function
    Inherits HashFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function CalculateHash(value As String) As String
        Return value.SHA1
    End Function

End Class
