Imports Sydadex.Sql

''' <summary>
''' Representa un registro del maestro Memberships en un DW SydadexFrame
''' </summary>
Public Class DwhMembership
    Public Property GroupId As String
    Public Property UserId As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each Memberships row links one user identifier to one group identifier.
    ''' </summary>
    Public Sub New(row As DataRow)
        GroupId = row.GetItem(Of String)("GroupId")
        UserId = row.GetItem(Of String)("UserId")
    End Sub
End Class
