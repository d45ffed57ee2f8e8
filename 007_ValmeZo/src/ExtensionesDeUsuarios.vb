' Extension methods that answer membership questions over a tree of users and groups, where a
' group's Users can hold both users and further groups. Names are always compared through
' MatchName, which ignores case. GruposDe recurses down the tree and adds each enclosing group's
' name on the way back up. Its result therefore runs from the matched user out to the outermost
' group. AllUsersBase and AllUsers walk the tree lazily, depth first.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeUsuarios

    <Extension()>
    Public Function TryGruposDe(parentGroup As IUserGroup, userName As String) As IEnumerable(Of String)
        ' Passes an empty list to [Try] as the fallback result, around the same lookup as
        ' GruposDe.
        Return [Try](Function() parentGroup.GruposDe(userName), New List(Of String))
    End Function

    <Extension()>
    Public Function GruposDe(parentGroup As IUserGroup, userName As String) As IEnumerable(Of String)
        ' Without a group or a user name, the result is empty rather than an exception.
        If parentGroup Is Nothing Or userName Is Nothing Then Return New String() {}
        If parentGroup.MatchName(userName) Then Return {parentGroup.Name}
        If TypeOf (parentGroup) Is IActiveDirectoryGroup Then
            ' Active Directory lookups receive only the text after the last backslash, so
            ' "DOM\ana" is looked up as "ana".
            Dim name As String = userName.Split("\").Last
            Dim grupos = parentGroup.TryCast(Of IActiveDirectoryGroup).FindGroupsOf(name)
            ' If the user is "DOM\ana", FindGroupsOf returns {"G1"} and the parent group is
            ' "Ventas", the result is {"DOM\ana","G1","Ventas"}. An empty lookup result gives an
            ' empty list.
            If grupos.Count > 0 Then Return {userName}.Concat(grupos).Concat({parentGroup.Name}).Distinct.ToList
            Return New String() {}
        End If
        Dim grps As New List(Of String)
        For Each userBase In parentGroup.Users
            If TypeOf (userBase) Is IUserGroup Then
                grps.AddRange(GruposDe(userBase, userName))
            ElseIf userBase.MatchName(userName) Then
                grps.Add(userBase.Name)
            End If
        Next
        ' The parent's name is appended only when something below it matched, so a non-member gets
        ' an empty list. Suppose user "ana" sits in group "B", and "B" sits in "A": the call for
        ' "B" returns {"ana","B"}, and the call for "A" then returns {"ana","B","A"}.
        If Not grps.IsEmpty Then grps.Add(parentGroup.Name)
        Return grps.Distinct.ToList
    End Function

    <Extension()>
    Public Function Contains(parentGroup As IUserGroup, nombre As String) As Boolean
        ' "*" and "?" count as members of any group, including a null one. Any other name must be
        ' the group's own name or a name somewhere below it.
        Return If(nombre = "*" Or nombre = "?", True,
               parentGroup IsNot Nothing AndAlso (parentGroup.MatchName(nombre) OrElse parentGroup.AllUsersBase.Any(Function(userBase) userBase.MatchName(nombre))))
    End Function

    <Extension()>
    Public Function FindGroup(parentGroup As IUserGroup, groupName As String) As IUserGroup
        If parentGroup Is Nothing Then Return Nothing
        If parentGroup.MatchName(groupName) Then Return parentGroup
        ' Returns the first matching group in depth-first order, or Nothing.
        Return parentGroup.AllUsersBase.OfType(Of IUserGroup).FirstOrDefault(Function(group) group.MatchName(groupName))
    End Function

    <Extension()>
    Public Function MatchName(userBase As IUserBase, name As String) As Boolean
        ' The null-conditional calls keep a null Name or a null argument from throwing.
        Return userBase.Name?.ToUpperInvariant = name?.ToUpperInvariant
    End Function

    <Extension()>
    Public Iterator Function AllUsersBase(parentGroup As IUserGroup) As IEnumerable(Of IUserBase)
        For Each userBase In parentGroup.Users
            Yield userBase
            If TypeOf (userBase) Is IUserGroup Then
                For Each subuserBase In AllUsersBase(userBase)
                    Yield subuserBase
                Next
            End If
        Next
    End Function

    <Extension()>
    Public Iterator Function AllUsers(parentGroup As IUserGroup) As IEnumerable(Of IUser)
        ' Duplicates are dropped by exact, case-sensitive Name, and only the first occurrence is
        ' kept.
        Dim added As New HashSet(Of String)
        For Each userBase In parentGroup.AllUsersBase
            If TypeOf (userBase) Is IUser Then
                If added.Contains(userBase.Name) Then Continue For
                added.Add(userBase.Name)
                Yield userBase
            End If
        Next
    End Function

End Module
