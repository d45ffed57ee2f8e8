' Holds one user group read from a row and, through SetHierarchy, links it into a tree built from
' flat lists of groups, users and memberships. Name stores the group identifier. Children are the
' groups whose ParentId equals it, and members are the users whose Name appears in a membership
' with this GroupId. The IUserGroup view returns subgroups followed by users.
Imports Sydadex.Sql

''' <summary>
''' Representa un registro del maestro User_Groups en un DW SydadexFrame
''' </summary>
<SerializationPriority(SerializationPriorities.DataTypes)>
Public Class DwhGroup
    Implements IUserGroup

    Public Property Name As String Implements IUserBase.Name
        Get
            Return _GroupId
        End Get
        Set(value As String)
            _GroupId = value
        End Set
    End Property
    Dim _GroupId As String

    Public Property ParentId As String

    <Text.Json.Serialization.JsonIgnore>
    Public Property Subgroups As List(Of DwhGroup)
    <Text.Json.Serialization.JsonIgnore>
    Public Property Users As List(Of DwhUser)
    <Text.Json.Serialization.JsonIgnore>
    Public Property Parent As DwhGroup

    <Text.Json.Serialization.JsonIgnore>
    Private Property Path As String Implements IUserGroup.Path, IUserBase.Path

    <Text.Json.Serialization.JsonIgnore>
    Private Property IUserGroup_Users As List(Of IUserBase) Implements IUserGroup.Users
        Get
            ' Builds a new list on each read, with subgroups before users; assigning through this
            ' interface has no effect.
            Return Subgroups.EmptyIfNull.Cast(Of IUserBase).Concat(Users.EmptyIfNull).ToList
        End Get
        Set(value As List(Of IUserBase))

        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(row As DataRow)
        Name = row.GetItem(Of String)("GroupId")
        ParentId = row.GetItem(Of String)("ParentId")
    End Sub

    Public Sub SetHierarchy(allGroups As IEnumerable(Of DwhGroup), allUsers As IEnumerable(Of DwhUser), allMemberships As IEnumerable(Of DwhMembership))
        Subgroups = allGroups.Where(Function(g) g.ParentId = Name).OrderBy(Function(g) g.Name).ToList

        Dim usersFromGroup = allMemberships.Where(Function(mem) mem.GroupId = Name).Select(Function(mem) mem.UserId).ToList
        ' Users named in a membership but missing from allUsers are left out, and the members are
        ' sorted by display name.
        Users = allUsers.Where(Function(u) usersFromGroup.Contains(u.Name)).OrderBy(Function(u) u.FullName).ToList

        For Each g In Subgroups
            ' AllParents holds this group and its ancestors, so a child already among them closes
            ' a loop: if A is parent of B and B is parent of A, A links B, then B finds A in [B,
            ' A] and throws.
            If AllParents.Contains(g) Then Throw New SydadexException(Language.Literals.InvalidUserGroupStructureThereIsRecursionInTheGroupHierarchy)
            ' Set before recursing so that the child's ancestor walk reaches this group.
            g.Parent = Me
            g.SetHierarchy(allGroups, allUsers, allMemberships)
        Next
    End Sub

    Private ReadOnly Iterator Property AllParents As IEnumerable(Of DwhGroup)
        Get
            Dim p = Me
            Do While p IsNot Nothing
                Yield p
                p = p.Parent
            Loop
        End Get
    End Property
End Class
