' Presents a string as an in-memory FileLocation. The text is turned into bytes once, in the
' constructor, and the read members serve that single array.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' File location whose content is text held in memory. Only ReadAllBytes, ReadAllText and ReadStream return data.
''' </summary>
Public Class MemoryLocation
    Inherits FileLocation

    ''' <summary>
    ''' ReadAllBytes returns this same array, so a caller who modifies the result changes what later
    ''' reads see.
    ''' </summary>
    Private ReadOnly Content As Byte()

    Public Sub New(content As String)

        ' ReadAllText decodes these bytes as UTF-8, so the text comes back unchanged only if
        ' GetBytes encodes as UTF-8.
        Me.Content = content.GetBytes

    End Sub

    Public Overrides ReadOnly Property FileName As String
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Overrides ReadOnly Property Localizator As String
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property Drive As IDrive
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Overrides Sub WriteBytes(bytes() As Byte)
        Throw New NotImplementedException
    End Sub

    Public Overrides Sub Delete()
        Throw New NotImplementedException
    End Sub

    Public Overrides Sub UpdateReadOnlyState()
        Throw New NotImplementedException
    End Sub

    Public Overrides Function ReadAllBytes() As Byte()

        Return Content

    End Function

    Public Overrides Function ReadAllText() As String
        Return Text.Encoding.UTF8.GetString(Content)
    End Function

    Public Overrides Function ReadStream() As IO.Stream
        ' Each call wraps the shared array in a new non-writable stream at position zero, so
        ' several readers do not disturb each other.
        Return New IO.MemoryStream(Content, False)
    End Function

    Public Overrides Sub WriteStream(stream As IO.Stream)
        Throw New NotImplementedException
    End Sub

    Public Overrides Function Exists() As Boolean
        Throw New NotImplementedException
    End Function

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        Throw New NotImplementedException
    End Function

End Class
