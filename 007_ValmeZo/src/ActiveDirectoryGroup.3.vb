Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Imports ValmeZo
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Medium)>
Public Class ActiveDirectoryGroup
    Inherits ActiveDirectoryEntity
    Implements IUserGroup
    Implements IActiveDirectoryGroup

    ''' <summary>
    ''' These are the characters that distinguished names escape with a backslash;
    ''' NormalizeActiveDirectoryName removes the backslash in front of each one.
    ''' </summary>
    Public Shared ReadOnly ActiveDirectoryScapedCharacters() As Char = {",", "\", "#", "+", "<", ">", ";", Chr(&H22), "="}

    Public Sub New(de As DirectoryEntry)
        MyBase.New(de)
        ' Per-instance cache from user name to group names; FindGroupsOf fills it and
        ' ForgiveGroupsAndUsers empties it.
        GroupsForUsers = New StringDictionary(Of IEnumerable(Of String))
    End Sub

    Public Sub New(miPath As String)
        Me.New(New DirectoryEntry(miPath))
        ' The string constructor stores the path so that IsInActiveDirectory can test its prefix.
        Me.Path = miPath
    End Sub

    Private Property Path As String Implements IUserGroup.Path
        Get
            Return _DomainPath
        End Get
        Set(value As String)
            _DomainPath = value
        End Set
    End Property

    Public Overrides Property Name As String
        Get
            ' If reading the name property throws for any reason, the path is returned in its
            ' place.
            Try
                Return DirEntry.Properties("name").Value
            Catch ex As Exception
                Return Path
            End Try

        End Get
        Set(value As String)
        End Set
    End Property

    Private _Groups As List(Of ActiveDirectoryGroup)
    Public ReadOnly Property Groups As IEnumerable(Of ActiveDirectoryGroup)
        Get
            ' Children are listed once and kept, so later directory changes stay hidden until
            ' ForgiveGroupsAndUsers is called.
            If _Groups Is Nothing Then
                With DirEntry
                    ' Both groups and organizational units are kept, sorted by ADsPath, and each
                    ' is wrapped in a new ActiveDirectoryGroup, so the tree can be walked down
                    ' level by level.
                    _Groups = .Children.Cast(Of Object).Select(Function(de) DirectCast(de, DirectoryEntry)).
                              Where(Function(de) de.SchemaClassName.ToLower = "group" Or de.SchemaClassName.ToLower = "organizationalunit").
                              OrderBy(Function(de) de.Path).
                              Select(Function(de) New ActiveDirectoryGroup(de)).ToList()
                End With
            End If
            Return _Groups
        End Get
    End Property

    Public ReadOnly Property GroupType As ActiveDirectoryGroupType
        Get
            Dim className As String
            ' Any exception while reading the schema class makes the entry Undefined rather than
            ' failing the caller.
            Try
                className = DirEntry.SchemaClassName.ToLower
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

            If _Users Is Nothing Then
                ' Groups list their members through the ADSI Members call, while organizational
                ' units list their direct children. Only entries whose schema class is user are
                ' kept, so nested groups and computers are dropped.
                Dim kind = Me.GroupType
                If kind = ActiveDirectoryGroupType.Group Then
                    With DirEntry

                        _Users = .Invoke("Members").Cast(Of Object).Select(Function(o) New With {.o = o, .de = New DirectoryEntry(o)}).
                                  Where(Function(a) a.de.SchemaClassName.ToLower = "user").
                                  Select(Function(a) New ActiveDirectoryUser(a.de)).ToList()

                    End With
                ElseIf kind = ActiveDirectoryGroupType.OrganizationalUnit Then
                    With DirEntry
                        _Users = .Children.Cast(Of Object).Select(Function(de) DirectCast(de, DirectoryEntry)).
                                  Where(Function(de) de.SchemaClassName.ToLower = "user").
                                  Select(Function(de) New ActiveDirectoryUser(de)).ToList()
                    End With
                Else
                    ' This empty array is not stored in _Users, so for other kinds every read
                    ' evaluates GroupType again.
                    Return New ActiveDirectoryUser() {}
                End If
            End If
            Return _Users
        End Get
    End Property

    Private _LastCached As Date?
    Private _AllEntries As List(Of IUserBase)
    ''' <summary>
    ''' Builds the IUserGroup.Users list with child groups first and users after, and stamps the
    ''' build time; assignments are ignored.
    ''' </summary>
    Private Property AllUsers As List(Of IUserBase) Implements IUserGroup.Users
        Get
            If _AllEntries Is Nothing Then
                _AllEntries = New List(Of IUserBase)
                _AllEntries.AddRange(Groups)
                _AllEntries.AddRange(Users)
                ' LastCached stays Nothing until this list is first built, and returns to Nothing
                ' after ForgiveGroupsAndUsers.
                _LastCached = DateTime.Now
            End If
            Return _AllEntries
        End Get
        Set(value As List(Of IUserBase))
        End Set
    End Property

    Public Function LastCached() As Date?
        Return _LastCached
    End Function

    ''' <summary>
    ''' Clears all lazy caches and the per-user group cache together, so no reader sees stale
    ''' children mixed with fresh ones.
    ''' </summary>
    Public Sub ForgiveGroupsAndUsers()
        _Groups = Nothing
        _Users = Nothing
        _AllEntries = Nothing
        _LastCached = Nothing
        GroupsForUsers.Clear()
    End Sub

    Public Function UserGroupsCachedCount() As Integer
        Return GroupsForUsers.Count
    End Function

    Public Function FindGroupsOf(userName As String) As IEnumerable(Of String)
        'sino esta en cache
        'si ese grupo no es local pregunto en el directory dado
        'sino pregunto en el equipo
        'salgo

        If GroupsForUsers.ContainsKey(userName) Then
            Return GroupsForUsers.Item(userName)
        ElseIf IsInActiveDirectory Then
            Dim foundGroups = FindActiveDirectoryGroupsOfUser(userName)
            ' The result is cached even when it is empty, including empty results from a failed
            ' search, so a later call for the same name does not search again.
            GroupsForUsers.Add(userName, foundGroups)
            Return foundGroups
        Else
            Dim foundGroups = FindLocalGroupsOf(userName)
            GroupsForUsers.Add(userName, foundGroups)
            Return foundGroups
        End If

    End Function

    Public ReadOnly Property IsInActiveDirectory As Boolean
        Get
            Return Path.StartsWith("LDAP://")
        End Get
    End Property

    Private Function ActiveDirectorySearchMembers(objectCategory As String, accountName As String) As IEnumerable(Of String)
        Try
            ' The account name is escaped before it goes into the filter. For example, "a(b"
            ' becomes "a\28b", so the value cannot change the filter's structure.
            Dim search = String.Format("(&(objectCategory={0})(samAccountName={1}))", objectCategory, EscapeLdapFilterValue(accountName))
            Dim rootDe = New DirectorySearcher(DirEntry, search)
            ' Takes the first match, casts its memberof values to an object array and reduces each
            ' distinguished name to its CN. Any exception, such as no match or a missing
            ' attribute, yields an empty list.
            Return DirectCast(rootDe.FindOne.GetDirectoryEntry.Properties("memberof").Value, Object()).Select(Function(g) CStr(g)).
                                                                                                     Select(Function(g) NormalizeActiveDirectoryName(g)).ToList
        Catch ex As Exception
            Return New String() {}
        End Try
    End Function

    Private Shared Function EscapeLdapFilterValue(value As String) As String
        If value Is Nothing Then Return value
        ' The backslash is replaced first; otherwise the backslashes added by the later escapes
        ' would be escaped a second time.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
    End Function

    Public Shared Function NormalizeActiveDirectoryName(adName As String) As String
        ' "CN=Admins,OU=Groups,DC=corp" becomes "Admins"; a string that does not start with CN= is
        ' only unescaped.
        Dim normalized = Regex.Replace(adName, "^CN=([^,]+).+$", "$1")
        For Each c In ActiveDirectoryScapedCharacters
            ' For example, "R\+D" becomes "R+D".
            normalized = normalized.Replace(String.Format("\{0}", c), CStr(c))
        Next
        Return normalized
    End Function

    Private Function FindActiveDirectoryGroupsOfUser(accountName As String) As IEnumerable(Of String)
        Dim userGroups = ActiveDirectorySearchMembers("User", accountName)
        ' The direct groups come first, followed by every group reached by walking their memberof
        ' chains.
        Return userGroups.Concat(FindActiveDirectoryGroupsOfGroups(userGroups)).ToList
    End Function

    Private Function FindActiveDirectoryGroupsOfGroups(initialGroups As IEnumerable(Of String)) As IEnumerable(Of String)

        ' Breadth-first walk. procesados stops cycles and repeated visits, so each group name is
        ' searched at most once, and the starting groups are part of the result.
        Dim cola = New Queue(Of String)(initialGroups)
        Dim procesados As New List(Of String)
        Dim grupo As String

        While cola.IsNotEmpty

            grupo = cola.Dequeue
            If procesados.Contains(grupo) Then Continue While

            procesados.Add(grupo)

            ' The normalized CN of a group is used as its samAccountName when searching for the
            ' groups that contain it.
            For Each s In ActiveDirectorySearchMembers("Group", grupo)
                cola.Enqueue(s)
            Next

        End While

        Return procesados
    End Function

    Private Function FindLocalGroupsOf(username As String) As IEnumerable(Of String)
        Dim res As IEnumerable(Of String) = New String() {}

        ' The machine context covers this computer's local accounts only; an unknown user leaves
        ' the empty array in res.
        Using pc = New AccountManagement.PrincipalContext(AccountManagement.ContextType.Machine)
            Using up = AccountManagement.UserPrincipal.FindByIdentity(pc, username)
                If up IsNot Nothing Then
                    up.GetUnderlyingObjectType()
                    Dim d = up.GetGroups()
                    ' ToList enumerates the groups before the Using blocks dispose the principal
                    ' and its context.
                    res = d.Select(Function(g) g.SamAccountName).ToList()
                End If
            End Using
        End Using

        Return res

    End Function

End Class
