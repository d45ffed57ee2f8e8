' Treats one entry inside a caller-owned, already open ZipArchive as a FileLocation. Every
' operation looks the entry up by name on each call, so nothing about the entry is cached. Whether
' an operation works depends on the mode the archive was opened in: ZipArchive allows reads only
' in Read or Update mode and deletes only in Update mode.
Imports System.IO.Compression
Imports ValmeZo.Language
Imports Sydadex.Sql
Public Class ZipFileLocation
    Inherits FileLocation
    Public Overrides ReadOnly Property Localizator As String
        Get
            Return _Localizator
        End Get
    End Property
    Private _Localizator As String
    Public Overrides ReadOnly Property FileName As String
        Get
            Return IO.Path.GetFileName(Localizator)
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return False
        End Get
    End Property
    Private ReadOnly archive As ZipArchive

    Public ReadOnly Property ValidEntryName As String
        Get
            ' ZIP entry names are relative, so a leading slash is dropped. For example,
            ' /docs/a.txt becomes docs/a.txt.
            Return Localizator.TrimStartingSlash
        End Get
    End Property

    Public Sub New(zipArchive As ZipArchive, localizator As String)
        Me.archive = zipArchive
        _Localizator = localizator
    End Sub
    Public Overrides Function ReadStream() As IO.Stream
        Dim entry = archive.GetEntry(ValidEntryName)
        ' A missing entry throws FileNotFoundException and does not return Nothing.
        If entry Is Nothing Then Throw New IO.FileNotFoundException(FileNotFoundInTheArchive, Localizator)
        Return entry.Open
    End Function

    Public Overrides Sub WriteStream(stream As IO.Stream)
        Dim entry = archive.GetEntry(ValidEntryName)
        ' The old entry is removed first because CreateEntry would otherwise add a second entry
        ' with the same name.
        entry?.Delete
        entry = archive.CreateEntry(ValidEntryName)
        Using archiveStream = entry.Open
            stream.CopyTo(archiveStream)
        End Using
    End Sub
    Public Overrides Function Exists() As Boolean
        Return archive.GetEntry(ValidEntryName) IsNot Nothing
    End Function
    Public Overrides Sub Delete()
        Dim entry = archive.GetEntry(ValidEntryName)
        ' Deleting a missing entry does nothing.
        entry?.Delete
    End Sub
    Public Overrides Function ParentDirectory() As IDirectoryLocation
        ' The parent is the localizator without its last slash-separated segment. For example,
        ' docs/a.txt gives docs, sharing the same archive.
        Return New ZipDirectoryLocation(archive, Localizator.SplitSlashes.AllButLast.Join("/"))
    End Function

    Public Overrides Sub UpdateReadOnlyState()
    End Sub
End Class
