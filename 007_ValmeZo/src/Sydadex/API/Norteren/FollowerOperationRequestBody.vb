' Request body with follower name and role text; UserRole enumerates roles User, Owner, Admin.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
    Public Enum UserRole As Integer
        User
        Owner
        Admin
    End Enum
    Public Class FollowerOperationRequestBody
        Public Property Follower As String
        Public Property UserRole As String
    End Class
End Namespace
