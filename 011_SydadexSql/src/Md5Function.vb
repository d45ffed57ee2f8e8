''' <summary>
''' Hashes the argument's text with the MD5 extension; Undefined passes through HashFunction
''' unchanged.
''' </summary>
<System.ComponentModel.Description("MD5")>
Friend Class Md5Function
    Inherits HashFunction

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function CalculateHash(value As String) As String
        Return value.MD5
    End Function

End Class
