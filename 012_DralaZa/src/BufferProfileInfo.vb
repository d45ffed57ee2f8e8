' Part of the profile JSON returned by the API; Pending gives the "pending" entry of counts, or 0
' when it is absent.
Imports Sydadex.Sql

Public Class BufferProfileInfo
    Public Property service As String
    Public Property counts As Dictionary(Of String, Integer)

    ReadOnly Property Pending As Integer
        Get
            Dim key = "pending"
            If counts.ContainsKey(key) Then
                Return counts(key)
            Else
                Return 0
            End If
        End Get
    End Property

End Class
