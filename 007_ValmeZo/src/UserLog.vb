' Record of one user request, holding the user name, the request text and a timestamp.
Imports Sydadex.Sql

<SDL("UserLog", SerializationModes.JsonMode)>
Public Class UserLog

    Public Property UserName As String
    Public Property LogDate As Date
    Public Property Request As String
    Public Sub New()
    End Sub
    Public Sub New(userName As String, request As String)
        ' Stamped with local time when constructed; the parameterless constructor leaves LogDate
        ' at its default.
        Me.LogDate = Date.Now
        Me.UserName = userName
        Me.Request = request
    End Sub
End Class
