Imports Sydadex.Sql
Imports ValmeZo
Imports System.DirectoryServices.AccountManagement
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports System.Web

<SerializationPriorityAttribute(SerializationPriorities.Group)>
Partial Public Class ActiveDirectoryGroup
    Inherits ActiveDirectoryEntity
    Implements IUserGroup, IActiveDirectoryGroup

    ''' <summary>
    ''' Per-user cache of FindGroupsOf results keyed by user name; entries are never refreshed one
    ''' by one, only cleared all at once by ForgiveGroupsAndUsers.
    ''' </summary>
    Public GroupsForUsers As New StringDictionary(Of IEnumerable(Of String))

    Public Sub New(de As DirectoryEntry)
        MyBase.New(de)
    End Sub

    ''' <summary>
    ''' The path is also stored in Path, which IsInActiveDirectory and the Name fallback read.
    ''' </summary>
    Public Sub New(miPath As String)
        Me.New(New DirectoryEntry(miPath))
        Path = miPath
    End Sub

    ' IUserGroup.Path is kept apart from the entry's Path (as ActiveDirectoryGroup.2 does).
    Private _DomainPath As String

    Private Property IUserGroup_Path As String Implements IUserGroup.Path
        Get
            Return _DomainPath
        End Get
        Set(ByVal value As String)
            _DomainPath = value
        End Set
    End Property

    Public Overrides Property Name As String Implements IActiveDirectoryGroup.Name
        Get
            Try
                ' If reading the "name" property throws for any reason, the group is named by its
                ' Path instead of failing.
                Return DirEntry.Properties("name").Value
            Catch ex As Exception
                Return Path
            End Try
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property


    Public ReadOnly Property Groups As IEnumerable(Of ActiveDirectoryGroup)
        Get
            If _Groups Is Nothing Then
                ' Keeps only direct children of class group or organizational unit, ordered by
                ' their ADsPath, and materializes them so later reads reuse the same wrapper
                ' objects.
                _Groups = (From de As DirectoryEntry In DirEntry.Children
                           Where de.SchemaClassName.ToLower = "group" Or de.SchemaClassName.ToLower = "organizationalunit"
                           Order By de.Path
                           Select New ActiveDirectoryGroup(de)).ToList
            End If
            Return _Groups
        End Get
    End Property

    ''' <summary>
    ''' Maps the schema class name case-insensitively to ActiveDirectoryGroupType; an exception
    ''' while reading the schema class gives Undefined instead of propagating.
    ''' </summary>
    ReadOnly Property GroupType As ActiveDirectoryGroupType
        Get
            Dim schemaClass As String
            Try
                schemaClass = DirEntry.SchemaClassName.ToLower
            Catch ex As Exception
                Return ActiveDirectoryGroupType.Undefined
            End Try
            Select Case schemaClass
                Case "group" : Return ActiveDirectoryGroupType.Group
                Case "organizationalunit" : Return ActiveDirectoryGroupType.OrganizationalUnit
                Case "computer" : Return ActiveDirectoryGroupType.Computer
                Case Else : Return ActiveDirectoryGroupType.Undefined
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Exposes GroupType to the interface as the enum member's name, e.g. "OrganizationalUnit".
    ''' </summary>
    Private Property IActiveDirectoryGroup_GroupType As String Implements IActiveDirectoryGroup.GroupType
        Get
            Return GroupType.ToString
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    Private Property DistinguishedName As String Implements IActiveDirectoryGroup.DistinguishedName
        Get
            Return DirEntry.Properties("distinguishedName").Value
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    Public ReadOnly Property Users As IEnumerable(Of ActiveDirectoryUser)
        Get
            If _Users Is Nothing Then
                Select Case GroupType
                    ' For a security group, members come from the ADSI "Members" method; each
                    ' returned object is bound to a new DirectoryEntry and only entries of class
                    ' user are kept, so nested groups and computers are dropped.
                    Case ActiveDirectoryGroupType.Group : _Users = CType(DirEntry.Invoke("Members"), IEnumerable).Cast(Of Object).Select(Function(o) New With {.o = o, .de = New DirectoryEntry(o)}).Where(Function(a) a.de.SchemaClassName.ToLower = "user").Select(Function(a) New ActiveDirectoryUser(a.de)).ToList
                    ' For an organizational unit, users are its direct children of class user;
                    ' users inside nested units are not included.
                    Case ActiveDirectoryGroupType.OrganizationalUnit : _Users = DirEntry.Children.Cast(Of DirectoryEntry).Where(Function(de) de.SchemaClassName.ToLower = "user").Select(Function(de) New ActiveDirectoryUser(de)).ToList
                    ' Any other type gives an empty array that is not stored, so the type check
                    ' runs again on the next read.
                    Case Else : Return {}
                End Select
            End If
            Return _Users
        End Get
    End Property

    Dim _Groups As IEnumerable(Of ActiveDirectoryGroup)
    Dim _Users As IEnumerable(Of ActiveDirectoryUser)
    Dim _AllEntries As List(Of IUserBase)
    Dim _LastCached As Date?

    ''' <summary>
    ''' Combined list for IUserGroup.Users, subgroups first and then users; reading it triggers both
    ''' lazy loads and stamps _LastCached with the local time of the build.
    ''' </summary>
    Private Property UserAndSubGroups As List(Of IUserBase) Implements IUserGroup.Users
        Get
            If _AllEntries Is Nothing Then
                _AllEntries = New List(Of IUserBase)
                _AllEntries.AddRange(Groups)
                _AllEntries.AddRange(Users)
                _LastCached = Date.Now
            End If
            Return _AllEntries
        End Get
        Set(ByVal value As List(Of IUserBase))
            Throw New NotImplementedException()
        End Set
    End Property

    Public Function LastCached() As Date?
        Return _LastCached
    End Function

    ''' <summary>
    ''' Resets every lazily built list, the cache timestamp and the per-user group cache, so the
    ''' next reads query the directory again.
    ''' </summary>
    Public Sub ForgiveGroupsAndUsers()
        Me._Groups = Nothing
        Me._Users = Nothing
        Me._AllEntries = Nothing
        Me._LastCached = Nothing
        GroupsForUsers.Clear()
    End Sub

    Public Function UserGroupsCachedCount() As Integer
        Return GroupsForUsers.Count
    End Function

    Public Function FindGroupsOf(userName As String) As IEnumerable(Of String) Implements IActiveDirectoryGroup.FindGroupsOf
        ' A cached result, even an empty one, is returned without querying again.
        If GroupsForUsers.ContainsKey(userName) Then Return GroupsForUsers(userName)
        If IsInActiveDirectory Then
            Dim groups = FindActiveDirectoryGroupsOfUser(userName)
            GroupsForUsers.Add(userName, groups)
            Return groups
        End If
        Dim g = FindLocalGroupsOf(userName)
        GroupsForUsers.Add(userName, g)
        Return g
    End Function

    Public ReadOnly Property IsInActiveDirectory As Boolean
        Get
            Return Path.StartsWith("LDAP://")
        End Get
    End Property

    Private Function ActiveDirectorySearchMembers(objectCategory As String, accountName As String) As IEnumerable(Of String)
        ' Any exception while searching or reading memberof, including FindOne finding no account,
        ' is caught below and yields an empty sequence.
        Try
            ' Backslash is escaped first so the backslashes added for *, ( and ) are not escaped a
            ' second time; e.g. "a(b)" becomes "a\28b\29".
            Dim safeName = accountName.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
            Dim filter As String = $"(&(objectCategory={objectCategory})(samAccountName={safeName}))"
            Dim mySearcher As DirectorySearcher = New DirectorySearcher(DirEntry, filter)
            Dim emailName As SearchResult = mySearcher.FindOne()
            Dim mem = CType(emailName.GetDirectoryEntry().Properties("memberof").Value, Object())
            Return mem.Select(Function(g) CType(g, String)).Select(Function(g) NormalizeActiveDirectoryName(g)).ToList
        Catch ex As Exception
            Return {}
        End Try
    End Function

    Public Shared Function NormalizeActiveDirectoryName(adName As String) As String
        ' Keeps only the first CN value of a distinguished name, e.g.
        ' "CN=Admins,OU=Groups,DC=corp,DC=local" becomes "Admins"; input that does not start with
        ' "CN=" is left as is before unescaping.
        Dim groupName = Regex.Replace(adName, "^CN=([^,]+).+$", "$1")
        ' Turns backslash-escaped special characters such as "\#" or "\+" back into the bare
        ' character.
        For Each c In ActiveDirectoryScapedCharacters
            groupName = groupName.Replace($"\{c}", CStr(c))
        Next
        Return groupName
    End Function

    Public Shared ReadOnly ActiveDirectoryScapedCharacters As IEnumerable(Of Char) = {","c, "\"c, "#"c, "+"c, "<"c, ">"c, ";"c, """"c, "="c}


    Private Function FindActiveDirectoryGroupsOfUser(accountName As String) As IEnumerable(Of String)
        ' Direct groups of the user, followed by the names reached by walking nested group
        ' membership from those groups.
        Dim listGroups = ActiveDirectorySearchMembers("User", accountName)
        Return listGroups.Concat(FindActiveDirectoryGroupsOfGroups(listGroups)).ToList
    End Function

    Private Function FindActiveDirectoryGroupsOfGroups(groups As IEnumerable(Of String)) As IEnumerable(Of String)

        ' Breadth-first walk in which the result list doubles as the visited set, so cyclic group
        ' membership terminates and each name is searched only once.
        Dim cola As New Queue(Of String)(groups)
        Dim listaResultado As New List(Of String)
        While cola.IsNotEmpty
            Dim actual As String = cola.Dequeue
            If listaResultado.Contains(actual) Then Continue While
            listaResultado.Add(actual)
            For Each folder In ActiveDirectorySearchMembers("Group", actual)
                cola.Enqueue(folder)
            Next
        End While
        Return listaResultado

    End Function
    Private Function FindLocalGroupsOf(username As String) As IEnumerable(Of String)
        Dim result As IEnumerable(Of String) = {}
        ' Looks the user up in the local machine's accounts; an unknown user gives an empty
        ' sequence, and the group names are materialized before the contexts are disposed.
        Using ctx As New PrincipalContext(ContextType.Machine)
            Using user = UserPrincipal.FindByIdentity(ctx, username)
                If user IsNot Nothing Then
                    Dim up = user.GetUnderlyingObjectType
                    Dim groups As PrincipalSearchResult(Of Principal) = user.GetGroups()
                    result = groups.Select(Function(g) g.SamAccountName).ToList
                End If
            End Using
        End Using
        Return result
    End Function


End Class
