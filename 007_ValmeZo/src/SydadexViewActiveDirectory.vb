' Exposes directory queries for the view through ISydadexViewActiveDirectory, all starting from
' the current user's root group. FindGroup resolves group names: an empty name means the root, and
' a name that cannot be resolved yields an empty sequence rather than Nothing.
Imports Sydadex.Sql

Public Class SydadexViewActiveDirectory
	Implements ISydadexViewActiveDirectory

	Public ReadOnly Property CurrentUserName As String Implements ISydadexViewActiveDirectory.CurrentUserName
		Get
			Return Device.UserName
		End Get
	End Property

	Public ReadOnly Property Root As IActiveDirectoryGroup Implements ISydadexViewActiveDirectory.Root
		Get
			Return ActiveDirectory.CurrentUserRootGroup
		End Get
	End Property

	''' <summary>
	''' A null or empty name returns the root group; a lookup that fails gives Nothing.
	''' </summary>
	Private Function FindGroup(groupName As String) As ActiveDirectoryGroup
		Dim grp As ActiveDirectoryGroup
		If groupName.IsNullOrEmpty Then
			grp = ActiveDirectory.CurrentUserRootGroup
		Else
			grp = [Try](Function() ActiveDirectory.FindGroup(groupName), Nothing)
		End If
		Return grp
	End Function

	Public Function ActiveDirectoryUsers(groupName As String) As IEnumerable(Of IActiveDirectoryUser) Implements ISydadexViewActiveDirectory.ActiveDirectoryUsers
		Dim grp = FindGroup(groupName)
		' Distinct drops users that appear more than once in AllUsers.
		Return (grp?.AllUsers().Distinct()).EmptyIfNull.Cast(Of IActiveDirectoryUser)
	End Function

	Public Function ActiveDirectoryGroups(groupName As String) As IEnumerable(Of IActiveDirectoryGroup) Implements ISydadexViewActiveDirectory.ActiveDirectoryGroups
		Dim grp = FindGroup(groupName)
		Return (grp?.AllGroups).EmptyIfNull
	End Function

	Public Function ActiveDirectoryMyGroups() As IEnumerable(Of IActiveDirectoryGroup) Implements ISydadexViewActiveDirectory.ActiveDirectoryMyGroups
		Return ActiveDirectoryUserGroups(Device.UserName)
	End Function

	Public Function ActiveDirectoryUserGroups(username As String) As IEnumerable(Of IActiveDirectoryGroup) Implements ISydadexViewActiveDirectory.ActiveDirectoryUserGroups
		Dim raiz = ActiveDirectory.CurrentUserRootGroup
		' GruposDe yields names only, so they are matched by Name against the root's AllGroups to
		' return group objects. Groups outside that tree are left out.
		Dim myGroups = raiz.GruposDe(username)
		Return raiz.AllGroups.Where(Function(g) myGroups.Contains(g.Name)).Cast(Of IActiveDirectoryGroup)
	End Function
End Class
