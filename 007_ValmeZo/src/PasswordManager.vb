' Keeps passwords for files, each stored under its path relative to a base directory. The list is
' loaded from a serialized file at construction and written back whole after every change. Lookups
' turn a FileLocation into that relative path and compare with EsEquivalente, so one entry serves
' a file whichever way its location is given.
Imports Sydadex.Sql

Public Class PasswordManager
    Friend ReadOnly PasswordsFile As IO.FileInfo

    Public ReadOnly Property Passwords As New List(Of FilePasword)
    Private ReadOnly Base As IDirectoryLocation

    Public Sub New(passwordsFile As IO.FileInfo, base As IDirectoryLocation)
        Me.PasswordsFile = passwordsFile
        Me.Base = base
        If PasswordsFile.ExistsNow Then
            ' A missing file, or a Nothing result from the read, leaves the list empty.
            Me.Passwords.AddRange(PasswordsFile.TrySydadexDeserialize(Of IEnumerable(Of FilePasword)).EmptyIfNull)
        End If

    End Sub

    Public Sub AddOrUpdatePassword(location As FileLocation, password As String)
        Dim p = GetPassword(location)
        If p Is Nothing Then
            Dim relativeLocation = location.RelativePathFrom(Base)
            p = New FilePasword With {
                .Path = relativeLocation,
                .Password = password
                }
            Passwords.Add(p)
        Else
            p.Password = password
        End If
        Me.Save()
    End Sub

    Public Sub DeletePassword(location As FileLocation)
        Dim p = GetPassword(location)
        If p IsNot Nothing Then
            Passwords.Remove(p)
            Me.Save()
        End If
    End Sub

    Private Sub Save()
        ' The directory is created first so the write can succeed on first use.
        PasswordsFile.Directory.CreateIfNotExists
        PasswordsFile.WriteText(Passwords.SydadexSerialize())
    End Sub

    Public Function GetPassword(location As FileLocation) As FilePasword
        Dim relativeLocation = location.RelativePathFrom(Base)
        ' SingleOrDefault raises an error if two entries match the same path.
        Return Passwords.Where(Function(p) p.Path.EsEquivalente(relativeLocation)).SingleOrDefault
    End Function

End Class
