' Wraps a directory group or organizational unit entry, lists its child groups and user members,
' and answers which groups a named user belongs to. Child groups, users and the combined list are
' read lazily and cached in fields until ForgiveGroupsAndUsers clears them. Membership lookups go
' to LDAP when the path starts with the LDAP prefix. There they resolve the user's direct groups
' and then walk nested groups breadth first. Otherwise they query the local machine's account
' store, and each answer is cached per user name.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Runtime.CompilerServices

<SerializationPriorityAttribute(SerializationPriorities.Low)> _
Public Class ActiveDirectoryGroup
    Inherits ActiveDirectoryEntity
    Implements IUserGroup, IActiveDirectoryGroup

    ''' <summary>
    ''' Characters that Active Directory names carry backslash-escaped; NormalizeActiveDirectoryName
    ''' removes the backslash in front of each one.
    ''' </summary>
    Private Shared ActiveDirectoryScapedCharacters As IEnumerable(Of Char) = {","c, "\"c, "#"c, "+"c, "<"c, ">"c, ";"c, """"c, "="c}
    ''' <summary>
    ''' Per-user cache of group names, filled by FindGroupsOf and emptied by ForgiveGroupsAndUsers;
    ''' UserGroupsCachedCount reports its size.
    ''' </summary>
    Private GroupsForUsers As New StringDictionary(Of IEnumerable(Of String))
    Private _Groups As List(Of ActiveDirectoryGroup)
    Private _Users As List(Of ActiveDirectoryUser)
    ''' <summary>
    ''' Backs IUserGroup.Path only, and is a separate value from the Path used by Name and
    ''' IsInActiveDirectory.
    ''' </summary>
    Private _DomainPath As String

    Public Sub New(de As DirectoryEntry)
        MyBase.New(de)
    End Sub
    Public Sub New(miPath As String)
        Me.New(New DirectoryEntry(miPath))
        ' Keeps the original string so IsInActiveDirectory and the Name fallback can use it.
        Path = miPath
    End Sub

    Private Property UserGroupPath As String Implements IUserGroup.Path
        Get
            Return _DomainPath
        End Get
        Set(value As String)
            _DomainPath = value
        End Set
    End Property

    Public Overrides Property Name() As String
        Get
            Dim toRet As String
            ' If reading the name property throws, the path is returned instead.
            Try
                toRet = DirEntry.Properties("name").Value
            Catch ex As Exception
                toRet = Path
            End Try
            Return toRet
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Public ReadOnly Property Groups() As IEnumerable(Of ActiveDirectoryGroup)
        Get
            If _Groups Is Nothing Then
                ' Keeps only direct children whose schema class is group or organizationalunit,
                ' compared case-insensitively and sorted by path; the list is built once and kept
                ' until cleared.
                _Groups = (From de In DirEntry.Children.Cast(Of System.Object)().Select(Function(de) CType(de, DirectoryEntry)).Where(Function(de) de.SchemaClassName.ToLower = "group" Or de.SchemaClassName.ToLower = "organizationalunit").OrderBy(Function(de) de.Path) Select New ActiveDirectoryGroup(de)).ToList
            End If
            Return _Groups
        End Get
    End Property

    Public ReadOnly Property GroupType As ActiveDirectoryGroupType
        Get
            Try
                ' Any failure reading the schema class, or a class not listed here, gives
                ' Undefined.
                Select Case DirEntry.SchemaClassName.ToLower
                    Case "group"
                        Return ActiveDirectoryGroupType.Group
                    Case "organizationalunit"
                        Return ActiveDirectoryGroupType.OrganizationalUnit
                    Case "computer"
                        Return ActiveDirectoryGroupType.Computer
                End Select
            Catch ex As Exception
                Return ActiveDirectoryGroupType.Undefined
            End Try
            Return ActiveDirectoryGroupType.Undefined
        End Get
    End Property
    Public ReadOnly Property Users() As IEnumerable(Of ActiveDirectoryUser)
        Get
            If _Users Is Nothing Then
                Select Case GroupType
                    Case ActiveDirectoryGroupType.Group
                        ' Groups list their members through the ADSI Members method and keep
                        ' entries of class user; organizational units use their direct user
                        ' children instead.
                        _Users = (From o In CType(DirEntry.Invoke("Members"), IEnumerable).Cast(Of Object) Select objetos = o, de = New DirectoryEntry(o) Where de.SchemaClassName.ToLower = "user").Select(Function(a) New ActiveDirectoryUser(a.de)).ToList
                    Case ActiveDirectoryGroupType.OrganizationalUnit
                        _Users = (From de In DirEntry.Children.Cast(Of System.Object)().Select(Function(de) CType(de, DirectoryEntry)).Where(Function(de) de.SchemaClassName.ToLower = "user") Select New ActiveDirectoryUser(de)).ToList
                    Case Else
                        ' Any other type gets a fresh empty array that is not cached, so later
                        ' calls evaluate the type again.
                        Return New ActiveDirectoryUser(-1) {}
                End Select
            End If
            Return _Users
        End Get
    End Property
    Private _AllEntries As List(Of IUserBase)
    Private Property _Users_ As List(Of IUserBase) Implements IUserGroup.Users
        Get
            If _AllEntries Is Nothing Then
                ' Groups are added before users, and the time of this first build is what
                ' LastCached returns.
                _AllEntries = New List(Of IUserBase)
                _AllEntries.AddRange(Me.Groups)
                _AllEntries.AddRange(Me.Users)
                _LastCached = Date.Now
            End If
            Return _AllEntries
        End Get
        Set(value As List(Of IUserBase))
            Throw New NotImplementedException
        End Set
    End Property
    Private _LastCached As Date?
    Public Function LastCached() As Date? Implements IUserGroup.LastCached
        Return _LastCached
    End Function

    ''' <summary>
    ''' Drops every cache so the next access re-reads the directory and re-resolves memberships.
    ''' </summary>
    Public Sub ForgiveGroupsAndUsers() Implements IUserGroup.ForgiveGroupsAndUsers
        Me._Groups = Nothing
        Me._Users = Nothing
        Me._AllEntries = Nothing
        Me._LastCached = Nothing
        Me.GroupsForUsers.Clear()
    End Sub

    Public Function UserGroupsCachedCount() As Integer Implements IUserGroup.UserGroupsCachedCount
        Return Me.GroupsForUsers.Count
    End Function

    Public Function FindGroupsOf(userName As String) As IEnumerable(Of String) Implements IUserGroup.FindGroupsOf
        ' Cached answers, including empty ones, are returned as stored until ForgiveGroupsAndUsers
        ' runs.
        If Me.GroupsForUsers.ContainsKey(userName) Then
            Return Me.GroupsForUsers(userName)
        ElseIf Me.IsInActiveDirectory Then

            Dim groupsOfUsers = Me.FindActiveDirectoryGroupsOfUser(userName)
            Me.GroupsForUsers.Add(userName, groupsOfUsers)
            Return groupsOfUsers
        Else
            Dim groupsOfUsers = Me.FindLocalGroupsOf(userName)
            Me.GroupsForUsers.Add(userName, groupsOfUsers)
            Return groupsOfUsers
        End If
    End Function

    Public ReadOnly Property IsInActiveDirectory As Boolean Implements IUserGroup.IsInActiveDirectory
        Get
            Return Path.StartsWith("LDAP://")
        End Get
    End Property

#Region "Active Directory"
    Private Function ActiveDirectorySearchMembers(objectCategory As String, accountName As String) As IEnumerable(Of String)
        Try
            ' Both values are escaped so characters such as * or ( in an account name match
            ' literally instead of changing the filter.
            Dim ldapQuery As String = String.Format("(&(objectCategory={0})(samAccountName={1}))", EscapeLdapFilterValue(objectCategory), EscapeLdapFilterValue(accountName))
            Dim searcher As DirectorySearcher = New DirectorySearcher(DirEntry, ldapQuery)
            Dim result As SearchResult = searcher.FindOne()
            ' The search runs under this entry; no match, a missing memberof attribute or any
            ' other failure falls to the catch and yields an empty list.
            Dim members = CType(result.GetDirectoryEntry().Properties("memberof").Value, Object())
            Return members.Select(Of String)(Function(g) CStr(g)).Select(Function(g) NormalizeActiveDirectoryName(g)).ToList
        Catch ex As Exception
            Return {}
        End Try
    End Function
    Private Shared Function EscapeLdapFilterValue(value As String) As String
        If value Is Nothing Then Return Nothing
        ' Backslash is replaced first so the backslashes added by the later replacements are not
        ' escaped again; for example a*b becomes a\2ab.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function
    Public Shared Function NormalizeActiveDirectoryName(adName As String) As String
        ' Keeps the text between CN= and the first comma, so CN=Sales,OU=Groups,DC=example becomes
        ' Sales; a value that does not match is left unchanged.
        Dim toRet = Regex.Replace(adName, "^CN=([^,]+).+$", "$1")
        For Each c In ActiveDirectoryScapedCharacters
            ' For example, A\+B becomes A+B.
            toRet = toRet.Replace(String.Format("\{0}", c), CStr(c))
        Next
        Return toRet
    End Function
    Private Function FindActiveDirectoryGroupsOfUser(accountName As String) As IEnumerable(Of String)
        Dim groupsOfUser As IEnumerable(Of String) = ActiveDirectorySearchMembers("User", accountName)
        ' Direct groups come first, followed by every group reached by walking their nesting.
        Return groupsOfUser.Concat(FindActiveDirectoryGroupsOfGroups(groupsOfUser)).ToList
    End Function
    Private Function FindActiveDirectoryGroupsOfGroups(groups As IEnumerable(Of String)) As IEnumerable(Of String)
        Dim allGroups As New Queue(Of String)(groups)
        Dim recursiveGroups As New List(Of String)
        Dim group As String
        ' Breadth-first walk in which each name is looked up once as a group account and its
        ' memberof groups are queued. The visited list stops cycles such as A in B and B in A, and
        ' it is returned, so it includes the starting groups.
        While allGroups.IsNotEmpty
            group = allGroups.Dequeue
            If recursiveGroups.Contains(group) Then Continue While
            recursiveGroups.Add(group)
            For Each g In Me.ActiveDirectorySearchMembers("Group", group)
                allGroups.Enqueue(g)
            Next
        End While
        Return recursiveGroups
    End Function
#End Region
#Region "Local"
    Private Function FindLocalGroupsOf(username As String) As IEnumerable(Of String)
        Dim groupsOfUsers As IEnumerable(Of String) = {}
        ' Looks the user up in the local machine's account store, and both objects are disposed
        ' when the block ends.
        Using context As PrincipalContext = New PrincipalContext(ContextType.Machine),
        user As UserPrincipal = UserPrincipal.FindByIdentity(context, username)
            ' An unknown user leaves the empty result, which FindGroupsOf then caches like any
            ' other answer.
            If Not user Is Nothing Then
                Dim objectType As Type = user.GetUnderlyingObjectType()
                Dim groupSearchResults As PrincipalSearchResult(Of Principal) = user.GetGroups()
                ' Groups are reported by their account names.
                groupsOfUsers = groupSearchResults.Select(Of String)(Function(g) g.SamAccountName).ToList
            End If
        End Using
        Return groupsOfUsers
    End Function
#End Region
End Class
