' One Excel row read as a status update; Publish defaults to True.
Imports Sydadex.Sql

Public Class BufferStatusUpdate

    Public Property ID As String
    Public Property Publish As Boolean = True
    Public Property Text As String
    Public Property Link As Uri
    Public Property Photo As Uri

End Class
