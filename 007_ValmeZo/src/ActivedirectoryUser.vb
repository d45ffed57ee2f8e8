' Wraps a directory user entry and exposes a domain-qualified name, an account name and a display
' name. Each falls back to another property when the first is missing or empty, and every setter
' throws.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Runtime.CompilerServices

<SerializationPriorityAttribute(SerializationPriorities.Low)> _
Public Class ActiveDirectoryUser
    Inherits ActiveDirectoryEntity
    Implements IUser, IActiveDirectoryUser
    Public Sub New(de As DirectoryEntry)
        MyBase.New(de)
    End Sub
    Public Sub New(miPath As String)
        Me.New(New DirectoryEntry(miPath))
    End Sub

    Public Overrides Property Name As String Implements IUser.Name, IActiveDirectoryUser.Name
        Get
            ' For example, domain EXAMPLE and account jdoe give EXAMPLE\jdoe.
            Return ActiveDirectory.ComputerDomainName & "\" & Account
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Private ReadOnly Property sAMAccountName As String
        Get
            Try
                Return DirEntry.Properties("sAMAccountName").Value
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property
    Public ReadOnly Property Account As String
        Get
            Dim val = sAMAccountName
            ' VB string comparison treats Nothing as empty, so a missing sAMAccountName and a
            ' failed read both fall back to the entry's own name.
            If val = String.Empty Then val = DirEntry.Name
            Return val
        End Get
    End Property
    Public Property FullName As String Implements IUser.FullName, IActiveDirectoryUser.FullName
        Get
            Dim val As String = DirEntry.Properties("FullName").Value
            ' Same fallback: an absent or empty FullName uses the name property instead.
            If val = String.Empty Then val = DirEntry.Properties("name").Value
            Return val
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property
End Class
