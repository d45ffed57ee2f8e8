' Builds connection strings from a server, a database and optional credentials or a database file.
' Three public overloads choose the mode and pass everything to one private builder. The builder
' emits Key=Value pairs joined by semicolons, skipping each part that is Nothing. The private
' constructor means no instance can be created outside the class.
Imports System.IO

Public MustInherit Class SqlConnectionStringBuilder
    Implements IStatic

    Private Sub New()
    End Sub
    ''' <summary>
    ''' Each non-Nothing value passes through EncodeForConnectionString. Integrated Security is
    ''' always written, as True or False. An empty string is not Nothing, so it still yields a pair
    ''' such as "Data Source=".
    ''' </summary>
    Private Shared Function GetConnection(serverName As String, db As String, integrated As Boolean, userName As String, password As String, file As FileInfo) As String
        Dim attributes As New List(Of String)
        If serverName IsNot Nothing Then
            attributes.Add($"Data Source={serverName.EncodeForConnectionString}")
        End If
        If file IsNot Nothing Then
            attributes.Add($"AttachDbFilename={file.FullName.EncodeForConnectionString}")
        End If
        If db IsNot Nothing Then
            attributes.Add($"Initial Catalog={db.EncodeForConnectionString}")
        End If
        attributes.Add($"Integrated Security={If(integrated = True, "True", "False")}")
        If userName IsNot Nothing Then
            attributes.Add($"User ID={userName.EncodeForConnectionString}")
        End If
        If password IsNot Nothing Then
            attributes.Add($"Password={password.EncodeForConnectionString}")
        End If
        Return String.Join(";", attributes)
    End Function
    Public Shared Function GetConnection(serverName As String, db As String) As String
        ' Integrated security with no user or password. For example, ("srv", "db") gives Data
        ' Source, Initial Catalog and Integrated Security=True, in that order.
        Return GetConnection(serverName, db, True, Nothing, Nothing, Nothing)
    End Function
    Public Shared Function GetConnection(serverName As String, db As String, userName As String, password As String) As String
        ' A SQL login: Integrated Security=False, followed by User ID and Password.
        Return GetConnection(serverName, db, False, userName, password, Nothing)
    End Function
    Public Shared Function GetConnection(serverName As String, db As String, attachFile As FileInfo) As String
        ' Integrated security plus AttachDbFilename, built from the file's full path and placed
        ' after Data Source.
        Return GetConnection(serverName, db, True, Nothing, Nothing, attachFile)
    End Function
End Class
