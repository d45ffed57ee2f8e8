Imports ValmeZo
Imports Sydadex.Sql
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Text.RegularExpressions

<SerializationPriority([Sql].SerializationPriorities.userGroups)>
Public Class ActiveDirectoryGroup
    Inherits ActiveDirectoryEntity
    Implements IUserGroup, IActiveDirectoryGroup

    ''' <summary>
    ''' Characters that a directory name may carry with a backslash escape;
    ''' NormalizeActiveDirectoryName strips the backslash in front of each.
    ''' </summary>
    Private Shared ActiveDirectoryScapedCharacters As Char() = {","c, "\"c, "#"c, "+"c, "<"c, ">"c, ";"c, Chr(34), "="c}

    ''' <summary>
    ''' GroupsForUsers must exist before FindGroupsOf or ForgiveGroupsAndUsers run, so it is created
    ''' here and both constructors share it.
    ''' </summary>
    Sub New(de As DirectoryEntry)
        MyBase.New(de)
        Me.GroupsForUsers = New StringDictionary(Of IEnumerable(Of String))
    End Sub

    ''' <summary>
    ''' Path is assigned after the base constructor runs, so the string passed in is what
    ''' IsInActiveDirectory later tests.
    ''' </summary>
    Sub New(miPath As String)
        Me.New(New DirectoryEntry(miPath))
        Me.Path = miPath
    End Sub

    Private Property DomainPath As String Implements IUserGroup.Path

    Public Overrides Property Name As String
        Get
            ' If the "name" property cannot be read, the path serves as the display name.
            Try
                Return DirEntry.Properties("name").Value
            Catch ex As Exception
                Return Me.Path
            End Try
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    Private _Groups As List(Of ActiveDirectoryGroup)
    Public ReadOnly Property Groups As IEnumerable(Of ActiveDirectoryGroup)
        Get
            ' Children are read once and kept. Only groups and organizational units are taken,
            ' ordered by path, so repeated reads see the same order.
            If Me._Groups Is Nothing Then
                Me._Groups = (From de As DirectoryEntry In DirEntry.Children Where de.SchemaClassName.ToLower() = "group" Or de.SchemaClassName.ToLower() = "organizationalunit" Order By de.Path Select New ActiveDirectoryGroup(de)).ToList
            End If
            Return Me._Groups
        End Get
    End Property

    Public ReadOnly Property GroupType As ActiveDirectoryGroupType
        Get
            Dim className As String
            Try
                ' A failure to read the schema class counts as Undefined rather than propagating.
                className = DirEntry.SchemaClassName.ToLower()
            Catch ex As Exception
                Return ActiveDirectoryGroupType.Undefined
            End Try
            If className.Equals("group") Then
                Return ActiveDirectoryGroupType.Group
            ElseIf className.Equals("organizationalunit") Then
                Return ActiveDirectoryGroupType.OrganizationalUnit
            ElseIf className.Equals("computer") Then
                Return ActiveDirectoryGroupType.Computer
            Else
                Return ActiveDirectoryGroupType.Undefined
            End If
        End Get
    End Property

    Private _Users As List(Of ActiveDirectoryUser)
    Public ReadOnly Property Users As IEnumerable(Of ActiveDirectoryUser)
        Get
            If Me._Users Is Nothing Then
                ' Membership comes from different places depending on the kind of entry. A Group
                ' lists its members through the ADSI "Members" call, and an OU holds users as
                ' direct children. Only entries whose schema class is "user" are kept in either
                ' case.
                Select Case GroupType
                    Case ActiveDirectoryGroupType.Group
                        Me._Users = (From o In CType(DirEntry.Invoke("Members"), IEnumerable) Let de = New DirectoryEntry(o) Where de.SchemaClassName.ToLower() = "user" Select New ActiveDirectoryUser(de)).ToList
                    Case ActiveDirectoryGroupType.OrganizationalUnit
                        Me._Users = (From de As DirectoryEntry In DirEntry.Children Where de.SchemaClassName.ToLower() = "user" Select New ActiveDirectoryUser(de)).ToList
                    Case Else
                        ' Computers and undefined entries yield an empty array on each read.
                        Return New ActiveDirectoryUser() {}
                End Select
            End If
            Return Me._Users
        End Get
    End Property

    Private _AllEntries As List(Of IUserBase)
    Private _LastCached As Date?
    Private Property AllEntries As List(Of IUserBase) Implements IUserGroup.Users
        Get
            ' The combined list is built from Groups first and Users second, and the build time is
            ' recorded for LastCached.
            If Me._AllEntries Is Nothing Then
                Me._AllEntries = New List(Of IUserBase)
                Me._AllEntries.AddRange(Me.Groups)
                Me._AllEntries.AddRange(Me.Users)
                Me._LastCached = DateTime.Now
            End If
            Return Me._AllEntries
        End Get
        Set(value As List(Of IUserBase))
            Throw New NotImplementedException
        End Set
    End Property

    Public Function LastCached() As DateTime? Implements IActiveDirectoryGroup.LastCached
        Return Me._LastCached
    End Function

    ''' <summary>
    ''' Drops every cached list and the per-user lookups, so the next read queries the directory
    ''' again. LastCached returns Nothing until AllEntries is rebuilt.
    ''' </summary>
    Public Sub ForgiveGroupsAndUsers() Implements IActiveDirectoryGroup.ForgiveGroupsAndUsers
        Me._Groups = Nothing
        Me._Users = Nothing
        Me._AllEntries = Nothing
        Me._LastCached = Nothing
        Me.GroupsForUsers.Clear()
    End Sub

    Private Property GroupsForUsers As StringDictionary(Of IEnumerable(Of String))

    Public Function UserGroupsCachedCount() As Integer Implements IActiveDirectoryGroup.UserGroupsCachedCount
        Return Me.GroupsForUsers.Count
    End Function

    Public Function FindGroupsOf(userName As String) As IEnumerable(Of String) Implements IActiveDirectoryGroup.FindGroupsOf
        ' A user name already looked up is answered from the cache, even if it found no groups.
        If Me.GroupsForUsers.ContainsKey(userName) Then
            Return Me.GroupsForUsers(userName)
        ElseIf Me.IsInActiveDirectory Then
            Dim groupsOfUser As IEnumerable(Of String) = Me.FindActiveDirectoryGroupsOfUser(userName)
            Me.GroupsForUsers.Add(userName, groupsOfUser)
            Return groupsOfUser
        Else
            Dim groupsOfUser As IEnumerable(Of String) = Me.FindLocalGroupsOf(userName)
            Me.GroupsForUsers.Add(userName, groupsOfUser)
            Return groupsOfUser
        End If
    End Function

    Public ReadOnly Property IsInActiveDirectory As Boolean
        Get
            Return Me.Path.StartsWith("LDAP://")
        End Get
    End Property

    ''' <summary>
    ''' Finds the first object of the given category whose samAccountName matches under this entry,
    ''' and returns its memberof values reduced to plain names. Any failure, including no match,
    ''' gives an empty list.
    ''' </summary>
    Private Function ActiveDirectorySearchMembers(objectCategory As String, accountName As String) As IEnumerable(Of String)
        Try
            Dim filter = String.Format("(&(objectCategory={0})(samAccountName={1}))", objectCategory, EscapeLdapFilterValue(accountName))
            Dim tree As Object() = DirectCast(New DirectorySearcher(DirEntry, filter).FindOne.GetDirectoryEntry.Properties("memberof").Value, Object())
            Return tree.Select(Of String)(Function(g) CStr(g)).Select(Function(g) NormalizeActiveDirectoryName(g)).ToList
        Catch ex As Exception
            Return New String() {}
        End Try
    End Function

    Private Shared Function EscapeLdapFilterValue(value As String) As String
        If value Is Nothing Then Return value
        ' The backslash is replaced first so that the backslashes added by the later replacements
        ' are not escaped again. For example, "a*b" becomes "a\2ab".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
    End Function

    Public Shared Function NormalizeActiveDirectoryName(adName As String) As String
        ' Keeps the text between "CN=" and the first comma. "CN=R\+D,OU=Groups,DC=corp" becomes
        ' "R\+D", and the loop then turns that into "R+D". A value that does not match the pattern
        ' passes through unchanged.
        Dim r As String = Regex.Replace(adName, "^CN=([^,]+).+$", "$1")
        For Each sc In ActiveDirectoryScapedCharacters
            r = r.Replace(String.Format("\{0}", sc), sc)
        Next
        Return r
    End Function

    Private Function FindActiveDirectoryGroupsOfUser(accountName As String) As IEnumerable(Of String)
        Dim firstLevelGroups As IEnumerable(Of String) = Me.ActiveDirectorySearchMembers("User", accountName)
        ' The result holds the user's direct groups followed by everything the group walk returns.
        Return firstLevelGroups.Concat(Me.FindActiveDirectoryGroupsOfGroups(firstLevelGroups)).ToList
    End Function

    Private Function FindActiveDirectoryGroupsOfGroups(groups As IEnumerable(Of String)) As IEnumerable(Of String)
        Dim group As String
        ' Breadth-first walk over group membership. Each group is searched once, because the
        ' checked list blocks repeats, so membership cycles still end.
        Dim pendientes As New Queue(Of String)(groups)
        Dim checked As New List(Of String)
        While pendientes.IsNotEmpty
            group = pendientes.Dequeue()
            If Not checked.Contains(group) Then
                checked.Add(group)
                For Each g In Me.ActiveDirectorySearchMembers("Group", group)
                    pendientes.Enqueue(g)
                Next
            End If
        End While
        ' The result includes the starting groups as well as every group reached from them.
        Return checked
    End Function

    Private Function FindLocalGroupsOf(username As String) As IEnumerable(Of String)
        Dim groupNames As IEnumerable(Of String) = New String() {}
        ' Machine context: the account and its groups are resolved against the local computer's
        ' accounts.
        Using ctx As New PrincipalContext(ContextType.Machine)
            Using user = UserPrincipal.FindByIdentity(ctx, username)
                ' An unknown user yields the empty array.
                If Not user Is Nothing Then
                    user.GetUnderlyingObjectType()
                    Dim groups = user.GetGroups()
                    groupNames = groups.Select(Of String)(Function(g) g.SamAccountName).ToList
                End If
            End Using
        End Using
        Return groupNames
    End Function

End Class
