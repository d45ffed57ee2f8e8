''' <summary>
''' A single-part user name. Outer brackets are removed when it is constructed.
''' </summary>
Class UserName
    Inherits SimpleName

    Public Sub New(ByVal nombre As String)
        MyBase.New(nombre)
    End Sub

    ''' <summary>
    ''' The user statement with whatever extra command the user needs around it. No such command is
    ''' known for any dialect (the original's rule was not recovered), so the statement comes back as it is.
    ''' </summary>
    Friend Function AddUserCommandIfNeeded(sql As String, config As Config) As String
        Return sql
    End Function

End Class
