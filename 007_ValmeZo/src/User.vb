''' <summary>
''' Holds a user's full name and short name for the IUser contract.
''' </summary>
Public Class User
    Implements IUser
    Property FullName As String Implements IUser.FullName
    Property Name As String Implements IUser.Name
End Class
