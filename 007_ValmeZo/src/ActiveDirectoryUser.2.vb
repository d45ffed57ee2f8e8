' Wraps a directory user entry and exposes its account, a domain-qualified name and a display
' name, falling back to other properties when one is missing. Assignments to Name and FullName are
' ignored.
Imports System.DirectoryServices
Imports ValmeZo
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Medium)>
Public Class ActiveDirectoryUser
    Inherits ActiveDirectoryEntity
    Implements IUser

    Public Sub New(de As DirectoryEntry)
        MyBase.New(de)
    End Sub

    Public Sub New(miPath As String)
        Me.New(New DirectoryEntry(miPath))
    End Sub

    Public Overrides Property Name As String
        Get
            ' For example, account "jdoe" with domain name "CORP" gives "CORP\jdoe".
            Return String.Concat(ActiveDirectory.ComputerDomainName, "\", Account)
        End Get
        Set(value As String)
        End Set
    End Property

    Private ReadOnly Property sAMAccountName As String
        Get
            ' A read failure returns an empty string, which makes Account fall back to the entry's
            ' relative name, such as "CN=jdoe".
            Try
                Return DirEntry.Properties("sAMAccountName").Value
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property

    Public ReadOnly Property Account As String Implements IUser.Account
        Get
            Dim ac = sAMAccountName
            If ac = String.Empty Then
                ac = DirEntry.Name
            End If
            Return ac
        End Get
    End Property

    Public Property FullName As String Implements IUser.FullName
        Get
            ' The FullName property is tried first; when it is empty, the entry's name property is
            ' returned instead.
            Dim fname As String = DirEntry.Properties("FullName").Value
            If fname = String.Empty Then
                fname = DirEntry.Properties("name").Value
            End If
            Return fname
        End Get
        Set(value As String)
        End Set
    End Property

End Class
