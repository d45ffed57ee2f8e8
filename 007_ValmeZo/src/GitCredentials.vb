Imports Sydadex.Sql

<SDL("GIT CREDENTIALS", SerializationModes.AllProperties)>
Public Class GitCredentials

    ''' <summary>
    ''' Leaves Username and Password as Nothing; the file constructor fills them from a serialized
    ''' GitCredentials.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(file As Io.FileInfo)
        'Although the deserialization will do
        'all the magic for us, we should say that
        'it is of type GitCredentials otherwise
        'it is considered to be a Node and the
        'de-serialized properties are ignored
        file.ReadAllText.CronoDeserializeInto(Me)
    End Sub

    Public Property Username() As String
        Get
            Return _Username
        End Get
        Set(value As String)
            _Username = value
        End Set
    End Property
    ' ReSharper disable once InconsistentNaming
    Private _Username As String

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property
    ' ReSharper disable once InconsistentNaming
    Private _Password As String

End Class
