' Two separate jobs live here: matching slash-separated URL paths against route templates with
' "{name}" segments, and wrapping Active Directory or local machine directory entries as groups
' and users. ProxyRouteAttribute normalizes its template once into segments, then normalizes each
' incoming path the same way and compares them segment by segment. ActiveDirectoryGroup reads
' child groups and member users lazily from its DirectoryEntry and keeps them until
' ForgiveGroupsAndUsers clears them. FindGroupsOf remembers per user name either the LDAP memberOf
' closure of nested groups or the local machine groups. ActiveDirectoryUser derives display names
' from directory properties, falling back when a property is empty.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Text.RegularExpressions
Imports ValmeZo
Imports Sydadex.DataExtensions
Imports System.IO
Imports Sydadex.Sql

''' <summary>
''' Holds a route template as normalized segments; literal segments must match exactly and
''' brace-wrapped segments capture any value.
''' </summary>
Public Class ProxyRouteAttribute
    Inherits System.Attribute
    Public ReadOnly Property Path As String
        Get

            ' Rebuilds the path from normalized parts, so "/Prod/api/{id}/" reads back as
            ' "api/{id}".
            Return Parts.Join("/")
        End Get
    End Property
    Public Property Parts As IEnumerable(Of String)
    Sub New(ByVal path As String)
        Parts = GetParts(path)
    End Sub
    Private Function GetParts(ByVal path As String) As IEnumerable(Of String)
        path = path.TrimStart("/"c)
        ' Only one "Prod/" prefix is dropped, and only after leading slashes are removed, e.g.
        ' "/Prod/api/x/" becomes "api/x" and then ["api","x"].
        If path.StartsWith("Prod/") Then path = path.Substring(5)
        path = path.TrimEnd("/"c).Trim

        ' An empty or slash-only path has zero segments, so it matches only another empty
        ' template.
        If path.IsEmpty Then Return New String() {}

        Return path.Split("/").ToList
    End Function
    Public Function IsMatch(ByVal path As String) As Boolean
        Return GetDictionary(path) IsNot Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing on any mismatch, otherwise a map of variable name to captured segment;
    ''' IsMatch relies on that Nothing.
    ''' </summary>
    Public Function GetDictionary(ByVal path As String) As StringDictionary(Of String)
        Dim pathParts = GetParts(path)
        Dim result As New StringDictionary(Of String)
        ' Templates never match paths with a different segment count; there is no catch-all
        ' segment.
        If pathParts.Count <> Parts.Count Then Return Nothing
        For Each i In ExtensionesDeDouble.Range(Parts.Count, 0)
            Dim typePart = Parts.ElementAt(i)
            Dim pathPart = pathParts.ElementAt(i)
            ' When the path segment is literally the template text such as "{id}", the segment
            ' matches but no entry is added for that variable.
            If IsVariablePart(typePart) AndAlso typePart <> pathPart Then
                Dim k = typePart.CutLeft("{"c).CutRight("}"c)
                result.Add(k, pathPart)
            ElseIf typePart <> pathPart Then
                Return Nothing
            End If
        Next
        Return result
    End Function
    Public Function Variables() As IEnumerable(Of String)
        Return From p In Parts Where IsVariablePart(p) Select p.RemoveCurlyBrackets
    End Function
    Function IsVariablePart(ByVal part As String) As Boolean
        ' Template "users/{id}" gives variable "{id}"; a segment needs both braces, so "{id" stays
        ' literal.
        Return part.StartsWith("{") And part.EndsWith("}")
    End Function
    Public ReadOnly Property Precedence As Integer
        Get
            ' Counts literal segments before the first variable: "api/users/{id}" gives 2,
            ' "{x}/api" gives 0.
            Return Parts.TakeWhile(Function(p) Not IsVariablePart(p)).Count
        End Get
    End Property
End Class
<SerializationPriority(SerializationPriorities.Medium)>
Public Class ActiveDirectoryGroup
    Inherits ActiveDirectoryEntity
    Implements IUserGroup, IActiveDirectoryGroup

    Public Sub New(ByVal de As DirectoryEntry)
        MyBase.New(de)
    End Sub
    Public Sub New(ByVal miPath As String)
        Me.New(New DirectoryEntry(miPath))
        ' Keeps the constructor string as Path, which Name falls back to and IsInActiveDirectory
        ' inspects.
        Me.Path = miPath
    End Sub
    Private Property DomainPath As String Implements IUserGroup.Path
    Public Overrides Property Name As String
        Get
            ' Any failure reading the "name" property makes Name return the entry path instead of
            ' throwing.
            Try
                Return CStr(DirEntry.Properties("name").Value)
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
                ' Takes only child entries whose schema is group or organizationalUnit, sorts them
                ' by path, and caches the list until ForgiveGroupsAndUsers.
                _Groups = DirEntry.Children.Cast(Of Object).Select(Function(de) DirectCast(de, DirectoryEntry)).Where(Function(de) de.SchemaClassName.ToLower.IsIn(New String() {"group", "organizationalunit"})).OrderBy(Function(de) de.Path).Select(Function(de) New ActiveDirectoryGroup(de)).ToList
            End If
            Return _Groups
        End Get
    End Property
    Public ReadOnly Property GroupType() As ActiveDirectoryGroupType
        Get
            Dim schema As String

            Try
                schema = DirEntry.SchemaClassName.ToLower()
            Catch ex As Exception
                Return ActiveDirectoryGroupType.Undefined
            End Try

            If schema.Equals("group") Then
                Return ActiveDirectoryGroupType.Group
            ElseIf schema.Equals("organizationalunit") Then
                Return ActiveDirectoryGroupType.OrganizationalUnit
            ElseIf schema.Equals("computer") Then
                Return ActiveDirectoryGroupType.Computer
            Else
                Return ActiveDirectoryGroupType.Undefined
            End If
        End Get
    End Property
    Public ReadOnly Property Users As IEnumerable(Of ActiveDirectoryUser)
        Get
            If _Users Is Nothing Then
                ' Groups list members through the ADSI "Members" call, while organizational units
                ' list their direct child users; other entry types get a fresh empty array that is
                ' not cached, so it is rebuilt on every read.
                Select Case GroupType
                    Case ActiveDirectoryGroupType.Group
                        Me._Users = CType(DirEntry.Invoke("Members"), IEnumerable).Cast(Of Object).Select(Function(o) New With {o, .de = New DirectoryEntry(o)}).Where(Function(a) a.de.SchemaClassName.ToLower() = "user").Select(Function(a) New ActiveDirectoryUser(a.de)).ToList
                    Case ActiveDirectoryGroupType.OrganizationalUnit
                        Me._Users = DirEntry.Children.Cast(Of Object).Select(Function(de) DirectCast(de, DirectoryEntry)).Where(Function(de) de.SchemaClassName.ToLower() = "user").Select(Function(de) New ActiveDirectoryUser(de)).ToList
                    Case Else
                        Return New ActiveDirectoryUser() {}
                End Select
            End If
            Return _Users
        End Get
    End Property
    ''' <summary>
    ''' Exposes groups first, then users, as one list and records when it was built; the setter is
    ''' not supported.
    ''' </summary>
    Private Property AllEntries As List(Of IUserBase) Implements IUserGroup.Users
        Get
            If _AllEntries Is Nothing Then
                _AllEntries = New List(Of IUserBase)
                _AllEntries.AddRange(Groups)
                _AllEntries.AddRange(Users)
                _LastCached = Date.Now
            End If
            Return _AllEntries
        End Get
        Set(value As List(Of IUserBase))
            Throw New NotImplementedException
        End Set
    End Property
    Public Function LastCached() As Date?
        Return _LastCached
    End Function

    ''' <summary>
    ''' Clears every cache, including remembered per-user group lookups, so the next reads query the
    ''' directory again.
    ''' </summary>
    Public Sub ForgiveGroupsAndUsers()
        _Groups = Nothing
        _Users = Nothing
        _AllEntries = Nothing
        _LastCached = Nothing
        GroupsForUsers.Clear()
    End Sub
    Private _Groups As IEnumerable(Of ActiveDirectoryGroup)
    Private _Users As IEnumerable(Of ActiveDirectoryUser)
    Private _AllEntries As List(Of IUserBase)
    Private _LastCached As Date?
    Public Function UserGroupsCachedCount() As Integer
        Return GroupsForUsers.Count
    End Function
    ''' <summary>
    ''' Remembers FindGroupsOf results by user name; entries stay until ForgiveGroupsAndUsers.
    ''' </summary>
    Private Property GroupsForUsers As New StringDictionary(Of IEnumerable(Of String))
    ''' <summary>
    ''' The key is checked before adding, so repeated calls for one name return the first stored
    ''' result.
    ''' </summary>
    Public Function FindGroupsOf(ByVal userName As String) As IEnumerable(Of String)
        If GroupsForUsers.ContainsKey(userName) Then
            Return GroupsForUsers(userName)
        ElseIf IsInActiveDirectory Then
            Dim result = FindActiveDirectoryGroupsOfUser(userName)
            GroupsForUsers.Add(userName, result)
            Return result
        Else
            Dim result = FindLocalGroupsOf(userName)
            GroupsForUsers.Add(userName, result)
            Return result
        End If


    End Function

    Public ReadOnly Property IsInActiveDirectory As Boolean
        Get
            Return Path.StartsWith("LDAP://")
        End Get
    End Property
    Public Function UserSearchMembers(ByVal accountName As String, Optional ByVal thowifFail As Boolean = False) As IEnumerable(Of String)
        Return ActiveDirectorySearchMembers("User", accountName, thowifFail)
    End Function
    Private Function GroupSearchMembers(ByVal accountName As String, Optional ByVal thowifFail As Boolean = False) As IEnumerable(Of String)
        Return ActiveDirectorySearchMembers("Group", accountName, thowifFail)
    End Function
    Private Function ActiveDirectorySearchMembers(ByVal objectCategory As String, ByVal accountName As String, ByVal thowifFail As Boolean) As IEnumerable(Of String)
        Try
            ' The account name is escaped, so "a*b" yields
            ' "(&(objectCategory=User)(samAccountName=a\2ab))" and the asterisk matches literally,
            ' not as a wildcard.
            Dim filter As String = String.Format("(&(objectCategory={0})(samAccountName={1}))", objectCategory, EscapeLdapFilterValue(accountName))
            Dim mySearcher = New DirectorySearcher(DirEntry, filter)
            Dim mySearchResult As SearchResult = Nothing
            mySearchResult = mySearcher.FindOne()
            If mySearchResult IsNot Nothing Then
                ' memberof comes back as a single string for one value and as a collection for
                ' several; other values leave the list empty.
                Dim miembros = mySearchResult.GetDirectoryEntry().Properties("memberof").Value
                Dim r As New List(Of String)
                If TypeOf miembros Is String Then
                    r.Add(CStr(miembros))
                ElseIf TypeOf miembros Is IEnumerable Then
                    ValmeZo.ExtensionesDeEnumerable.AddRange(r, DirectCast(miembros, IEnumerable))
                End If
                Return r.Select(Function(g) NormalizeActiveDirectoryName(g)).ToList
            End If
        Catch ex As Exception
            ' Errors are swallowed unless the caller asks for them; failure then looks the same as
            ' no result.
            If thowifFail Then Throw
        End Try
        Return New String() {}
    End Function
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        ' Backslash is replaced first; escaping it later would double the backslashes added by the
        ' other replacements.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function
    Public Shared Function NormalizeActiveDirectoryName(ByVal adName As String) As String
        ' Keeps the first CN value of a distinguished name, e.g. "CN=Domain
        ' Users,CN=Users,DC=corp" becomes "Domain Users"; strings without that shape pass through,
        ' then escaped characters such as "\+" are unescaped.
        Dim r = Regex.Replace(adName, "^CN=([^,]+).+$", "$1")
        For Each c In ActiveDirectoryScapedCharacters
            r = r.Replace($"\{c}", c)
        Next
        Return r
    End Function
    Public Shared ReadOnly ActiveDirectoryScapedCharacters As Char() = {",", "\", "#", "+", "<", ">", ";", Chr(34), "="}
    Public Function FindActiveDirectoryGroupsOfUser(ByVal accountName As String, Optional ByVal thowifFail As Boolean = False) As IEnumerable(Of String)
        Dim p = UserSearchMembers(accountName, thowifFail)
        ' The traversal result begins with the direct groups themselves, so each direct group
        ' appears in both parts of the returned list.
        Return p.Concat(FindActiveDirectoryGroupsOfGroups(p, thowifFail)).ToList
    End Function
    Public Function FindActiveDirectoryGroupsOfGroups(ByVal groups As IEnumerable(Of String), Optional ByVal thowifFail As Boolean = False) As IEnumerable(Of String)
        ' Walks group membership breadth-first; the result list doubles as the visited set, so
        ' cyclic nesting still terminates.
        Dim queue As New Queue(Of String)(groups)
        Dim result As New List(Of String)
        Dim item As String
        While queue.IsNotEmpty
            item = queue.Dequeue
            If result.Contains(item) Then Continue While
            result.Add(item)
            For Each i In GroupSearchMembers(item, thowifFail)
                queue.Enqueue(i)
            Next
        End While
        Return result
    End Function

    Private Function FindLocalGroupsOf(ByVal username As String) As IEnumerable(Of String)
        Dim result As IEnumerable(Of String) = New String() {}
        ' Searches the local machine's accounts; an unknown user gives an empty list rather than
        ' an error.
        Using domainConext As New PrincipalContext(ContextType.Machine)
            Using _user = UserPrincipal.FindByIdentity(domainConext, username)
                If _user IsNot Nothing Then
                    Dim p = _user.GetUnderlyingObjectType
                    Dim grupos = _user.GetGroups()
                    result = grupos.Select(Function(g) g.SamAccountName).ToList
                End If
            End Using
        End Using

        Return result
    End Function

End Class
<SerializationPriority(SerializationPriorities.Medium)>
Public Class ActiveDirectoryUser
    Inherits ActiveDirectoryEntity
    Implements IUser
    Public Sub New(ByVal de As DirectoryEntry)
        MyBase.New(de)
    End Sub
    Public Sub New(ByVal miPath As String)
        Me.New(New DirectoryEntry(miPath))
    End Sub
    Public Overrides Property Name As String
        Get
            ' Prefixes Account with ActiveDirectory.ComputerDomainName and a backslash, e.g.
            ' account "jsmith" becomes "<domain>\jsmith".
            Return ActiveDirectory.ComputerDomainName & "\" & Account
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Private ReadOnly Property sAMAccountName As String
        Get
            Try
                ' A read failure gives an empty string, which makes Account fall back to the entry
                ' name.
                Return CStr(DirEntry.Properties("sAMAccountName").Value)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property
    Public ReadOnly Property Account As String
        Get
            Dim r = sAMAccountName
            ' In Visual Basic a Nothing string equals String.Empty, so a missing property also
            ' triggers the fallback.
            If r = String.Empty Then r = DirEntry.Name
            Return r
        End Get
    End Property
    Public Property FullName As String Implements IUser.FullName
        Get
            ' CStr of a missing value gives Nothing, which also counts as empty, so the "name"
            ' property is used instead.
            Dim r = CStr(DirEntry.Properties("FullName").Value)
            If r = String.Empty Then r = CStr(DirEntry.Properties("name").Value)
            Return r
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

End Class
