' Group with a path and member users; members are IUserBase, so groups can nest inside groups.
Imports Sydadex.Sql

<SDL("User Group")>
Public Interface IUserGroup
    Inherits IUserBase
    Property Path As String
    Property Users As List(Of IUserBase)
End Interface
