''' <summary>
''' A named group with a path and a list of IUserBase members; Path also serves IUserBase.Path.
''' </summary>
Public Class UserGroup
    Implements IUserGroup
    Property Name As String Implements IUserGroup.Name
    Property Path As String Implements IUserGroup.Path, IUserBase.Path
    Property Users As New List(Of IUserBase) Implements IUserGroup.Users
End Class
