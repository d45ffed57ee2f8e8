' Wraps a local IO.FileInfo as a FileLocation, sending reads, writes, deletes and existence checks
' straight to that file object. Through ICustomSerialize it serializes as the FileInfo alone, and
' the name-derived properties are excluded. The read-only flag is cached in a field and changes
' only when UpdateReadOnlyState runs.
Imports Sydadex.Sql
Imports System.DirectoryServices
<SDL("FILE LOCATION", SerializationModes.Json)>
Public Class FileInfoLocation
    Inherits FileLocation
    Implements ICustomSerialize
    Public Property File As IO.FileInfo
        Get
            Return _File
        End Get
        Set(value As IO.FileInfo)
            _File = value
        End Set
    End Property
    Private _File As IO.FileInfo

    <NoSerialize>
    Public Overrides ReadOnly Property FileName As String
        Get
            ' Gives Nothing while no file is set, as after the parameterless constructor.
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
            Return _IsReadOnly
        End Get
    End Property
    Private _IsReadOnly As Boolean
    Public Sub New()
    End Sub
    Public Sub New(path As Sql.GenericPathString)
        File = path.ConvertTo(Of IO.FileInfo)
    End Sub
    Public Sub New(file As IO.FileInfo)
        Me.File = file
    End Sub
    Public Overrides Function ReadStream() As IO.Stream
        Return File.StreamForReading
    End Function
    Public Overrides Sub WriteStream(stream As IO.Stream)
        ' The parent folder is created first, so writing to a path inside a missing folder can
        ' succeed. Refresh afterwards reloads the FileInfo's cached state, such as existence and
        ' length, after the write.
        File.ParentDirectory.CreateIfNotExists
        File.WriteStream(stream)
        File.Refresh
    End Sub
    Public Overrides Sub Delete()
        File.EliminarArchivoSinPreguntar
    End Sub
    Public Overrides Function Exists() As Boolean
        Return File.ExistsNow
    End Function
    Public Overrides Function ParentDirectory() As IDirectoryLocation
        Return File?.Directory.ToDirectoryLocation
    End Function

    Public Overrides Sub UpdateReadOnlyState()
        ' A file that does not exist counts as writable. The result stays cached until the next
        ' call.
        _IsReadOnly = File.ExistsNow AndAlso File.IsReadOnly
    End Sub

    Public Function SerializeAs() As Object Implements ICustomSerialize.SerializeAs
        Return File
    End Function
End Class
