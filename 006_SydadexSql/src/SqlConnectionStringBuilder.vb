''' <summary>
''' Builds connection strings as semicolon-joined key=value pairs. The three public overloads choose
''' integrated security or a user and password, and optionally a database file to attach. All of
''' them funnel into the private GetConnection. The private constructor and MustInherit keep the
''' class from being instantiated, so it is used only through its shared members.
''' </summary>
Public MustInherit Class SqlConnectionStringBuilder
    Implements IStatic

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Keys are written in a fixed order: Data Source, AttachDbFilename, Initial Catalog,
    ''' Integrated Security, User ID, Password, Encrypt. A Nothing argument drops its key.
    ''' Integrated Security and Encrypt=True are always present, so with every other argument
    ''' Nothing the result is "Integrated Security=True;Encrypt=True".
    ''' </summary>
    Private Shared Function GetConnection(serverName As String, db As String, integrated As Boolean, userName As String, password As String, file As System.IO.FileInfo) As String
        Dim parts As New List(Of String)
        If serverName IsNot Nothing Then
            ' Values go through EncodeForConnectionString before being joined, so a ';' inside a
            ' value is handled there and not by the join.
            parts.Add($"Data Source={serverName.EncodeForConnectionString()}")
        End If
        If file IsNot Nothing Then
            parts.Add($"AttachDbFilename={file.FullName.EncodeForConnectionString()}")
        End If
        If db IsNot Nothing Then
            parts.Add($"Initial Catalog={db.EncodeForConnectionString()}")
        End If
        parts.Add($"Integrated Security={If(integrated, "True", "False")}")
        If userName IsNot Nothing Then
            parts.Add($"User ID={userName.EncodeForConnectionString()}")
        End If
        If password IsNot Nothing Then
            parts.Add($"Password={password.EncodeForConnectionString()}")
        End If
        parts.Add("Encrypt=True")
        Return String.Join(";", parts)
    End Function

    Public Shared Function GetConnection(serverName As String, db As String) As String
        Return GetConnection(serverName, db, True, Nothing, Nothing, Nothing)
    End Function

    Public Shared Function GetConnection(serverName As String, db As String, userName As String, password As String) As String
        ' Integrated security is turned off. A Nothing user or password simply omits that key.
        Return GetConnection(serverName, db, False, userName, password, Nothing)
    End Function

    Public Shared Function GetConnection(serverName As String, db As String, attachFile As System.IO.FileInfo) As String
        ' The attached file is written as its absolute FullName, under integrated security.
        Return GetConnection(serverName, db, True, Nothing, Nothing, attachFile)
    End Function

End Class 'SqlConnectionStringBuilder
