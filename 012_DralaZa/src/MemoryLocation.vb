Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' File location whose content is text held in memory. Only ReadAllBytes and ReadAllText return data.
''' </summary>
Public Class MemoryLocation
    Implements IFileLocation

    Private ReadOnly Content As Byte()

    Public Sub New(content As String)

        Me.Content = content.GetBytes

    End Sub

    Public ReadOnly Property FileName As String Implements IFileLocation.FileName
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property Localizator As String Implements IFileLocation.Localizator
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property Drive As IDrive
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements IFileLocation.IsReadOnly
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Sub WriteBytes(bytes() As Byte) Implements IFileLocation.WriteBytes
        Throw New NotImplementedException
    End Sub

    Public Sub Delete() Implements IFileLocation.Delete
        Throw New NotImplementedException
    End Sub

    Public Sub UpdateReadOnlyState() Implements IFileLocation.UpdateReadOnlyState
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' Returns the same array that is held, not a copy, so changes to it show up in later
    ''' reads.
    ''' </summary>
    Public Function ReadAllBytes() As Byte() Implements IFileLocation.ReadAllBytes

        Return Content

    End Function

    Public Function ReadAllText() As String Implements IFileLocation.ReadAllText
        Return Text.Encoding.UTF8.GetString(Content)
    End Function

    Public Function Exists() As Boolean Implements IFileLocation.Exists
        Throw New NotImplementedException
    End Function

    Public Function ParentDirectory() As IDirectoryLocation Implements IFileLocation.ParentDirectory
        Throw New NotImplementedException
    End Function

End Class
