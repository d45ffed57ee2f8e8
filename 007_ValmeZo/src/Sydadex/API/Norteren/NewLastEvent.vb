' Holds an event tagged with its project name; unlike Event, its Status uses the EventStatus enum,
' both dates may be unset, and Duration is a non-nullable Double.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
Public Class NewLastEvent

#Region " Properties "

    Public Property ProjectName As String

    Public Property Id As String

    Public Property NorterenId As String

    Public Property Name As String

    Public Property StartDate As Nullable(Of DateTimeOffset)

    Public Property EndDate As Nullable(Of DateTimeOffset)

    Public Property Status As EventStatus

    Public Property ContentType As String

    Public Property Content As String

    Public Property Duration As Double

#End Region

End Class
End Namespace
