' Places a file location on a local FileInfo. Reads and writes go straight to that file. Its
' read-only flag is a cached value that UpdateReadOnlyState refreshes, and it serializes as the
' FileInfo itself.
Imports Sydadex.Sql
Imports System.IO
Imports ValmeZo.Language

<SDL("FILE LOCATION")>
Public Class FileInfoLocation
    Inherits FileLocation
    Implements ICustomSerialize

    Private _IsReadOnly As Boolean

    Public Property File As FileInfo

    <NoSerialize>
    Public Overrides ReadOnly Property FileName As String
        Get
            ' With no file set this gives Nothing instead of throwing.
            Return File?.Name
        End Get
    End Property

    <NoSerialize>
    Public Overrides ReadOnly Property Localizator As String
        Get
            Return File.FullName
        End Get
    End Property

    <DontSerializeDefaultValue>
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return Me._IsReadOnly
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal path As GenericPathString)
        Me.File = path.ConvertTo(Of FileInfo)
    End Sub

    Public Sub New(ByVal file As FileInfo)
        Me.File = file
    End Sub

    Public Overrides Function ReadStream() As Stream
        Return Me.File.StreamForReading
    End Function

    Public Overrides Sub WriteStream(ByVal stream As Stream)
        ' The parent directory is created first, so writing to a new folder path works.
        Me.File.ParentDirectory.CreateIfNotExists
        Me.File.WriteStream(stream)
        ' FileInfo caches its state, so Refresh makes Exists and the other members reflect the
        ' file just written.
        Me.File.Refresh()
    End Sub

    Public Overrides Sub Delete()
        Me.File.EliminarArchivoSinPreguntar()
    End Sub

    Public Overrides Function Exists() As Boolean
        Return Me.File.ExistsNow
    End Function

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        Return Me.File?.Directory.ToDirectoryLocation
    End Function

    Public Overrides Sub UpdateReadOnlyState()
        ' A file that does not exist is counted as writable.
        Me._IsReadOnly = Me.File.ExistsNow AndAlso Me.File.IsReadOnly
    End Sub

    Public Function SerializeAs() As Object Implements ICustomSerialize.SerializeAs
        Return Me.File
    End Function

End Class
