' Addresses a single entry inside an open ZipArchive as a file location. The path is kept as the
' Localizator, and any leading slash is stripped to form the entry name. Reading, writing, testing
' for existence and deleting all look up that entry by name.
Imports Sydadex.Sql
Imports System.IO.Compression
Imports System.IO

Public Class ZipFileLocation
    Inherits FileLocation

    Public ZipArchive As ZipArchive
    Private _Localizator As String
    Public Overrides ReadOnly Property Localizator As String
        Get
            Return Me._Localizator
        End Get
    End Property
    Public Overrides ReadOnly Property FileName As String
        Get
            Return Path.GetFileName(Me.Localizator)
        End Get
    End Property
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property ValidEntryName As String
        Get
            ' Zip entry names carry no leading slash, so "/docs/a.txt" becomes "docs/a.txt".
            Return Me.Localizator.TrimStartingSlash
        End Get
    End Property

    Public Sub New(ByVal zipArchive As ZipArchive, ByVal localizator As String)
        Me.ZipArchive = zipArchive
        Me._Localizator = localizator
    End Sub

    Public Overrides Function ReadStream() As Stream
        Dim entry = Me.ZipArchive.GetEntry(Me.ValidEntryName)
        If entry Is Nothing Then Throw New FileNotFoundException(Language.Literals.FileNotFoundInTheArchive, Me.Localizator)
        Return entry.Open
    End Function

    Public Overrides Sub WriteStream(ByVal stream As Stream)
        Dim entry = Me.ZipArchive.GetEntry(Me.ValidEntryName)
        ' Any existing entry is removed first, because CreateEntry does not replace an entry and
        ' would leave two with the same name.
        entry?.Delete()
        entry = Me.ZipArchive.CreateEntry(Me.ValidEntryName)
        Using s = entry.Open
            ' The copy starts at the source stream's current position. Disposing the entry stream
            ' commits the data to the archive.
            stream.CopyTo(s)
        End Using
    End Sub

    Public Overrides Function Exists() As Boolean
        Return Me.ZipArchive.GetEntry(Me.ValidEntryName) IsNot Nothing
    End Function

    Public Overrides Sub Delete()
        Dim entry = Me.ZipArchive.GetEntry(Me.ValidEntryName)
        ' Deleting a missing entry does nothing.
        entry?.Delete()
    End Sub

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        ' The last path segment is dropped and the rest rejoined with "/", so "docs/sub/a.txt"
        ' gives the directory "docs/sub".
        Return New ZipDirectoryLocation(Me.ZipArchive, Me.Localizator.SplitSlashes.AllButLast.Join("/"))
    End Function

    ''' <summary>
    ''' Entries are always reported as writable, so there is no state to refresh.
    ''' </summary>
    Public Overrides Sub UpdateReadOnlyState()

    End Sub

End Class
