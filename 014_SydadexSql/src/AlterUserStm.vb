''' <summary>
''' Renders ALTER USER with the assignment list, flattened to one line, then hands that text and the
''' config to the user name's AddUserCommandIfNeeded and returns what it gives back.
''' </summary>
Friend Class AlterUserStm
    Inherits SqlStm
    ReadOnly User As UserName
    ReadOnly Assigments As AssignmentList
    Public Sub New(user As UserName, items As AssignmentList)
        MyBase.New(InstructionType.AlterUser)
        Me.User = user
        Assigments = items
    End Sub
    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim userCode = User.Code(config)
        Dim alterUserCmd = $"ALTER USER {userCode} WITH {Assigments.Code(config)}".EnUnaLinea
        Return User.AddUserCommandIfNeeded(alterUserCmd, config)
    End Function
End Class
