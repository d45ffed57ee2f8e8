Imports System.DirectoryServices

Public MustInherit Class ActiveDirectoryEntity : Implements IUserBase

    Protected Sub New(de As DirectoryEntry)
        DirEntry = de
        Path = de.Path
    End Sub

    Public DirEntry As DirectoryServices.DirectoryEntry

    Public Property Path As String Implements IUserBase.Path

    ''' <summary>
    ''' Groups and users each give their own name (a user's is DOMAIN\account).
    ''' </summary>
    Public MustOverride Property Name As String Implements IUserBase.Name

    Public Function EsGrupo() As Boolean
        ' Any schema class other than "user" counts as a group, and the test ignores case.
        Return DirEntry.SchemaClassName.ToLower <> "user"
    End Function
End Class
