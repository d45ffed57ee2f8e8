''' <summary>
''' Holds the available users and picks a user name, given the current one.
''' </summary>
Public Interface IUserAuthorizationsManager
    Property AvailableUsers As IUserGroup
    Function SelectUserName(currentUser As String) As String

End Interface
