' Holds one user read from a row, or built empty for writing. Name and FullName serve the IUser
' view over the stored user identifier and display name.
Imports Sydadex.Sql

''' <summary>
''' Representa un registro del maestro Users en un DW SydadexFrame
''' </summary>
<SerializationPriority(SerializationPriorities.DataTypes)>
Public Class DwhUser
    Implements IUser

    Public Property Name As String Implements IUser.Name
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property
    Public Property FullName As String Implements IUser.FullName
        Get
            Return _UserName
        End Get
        Set(value As String)
            _UserName = value
        End Set
    End Property
    Public Property UserEmail As String
    Public Property Active As Boolean
    Public Property IsAdmin As Boolean

    Dim _UserId, _UserName As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads five columns by name. Name and FullName go through their property setters into the
    ''' backing fields.
    ''' </summary>
    Public Sub New(row As DataRow)
        Name = row.GetItem(Of String)("UserId")
        FullName = row.GetItem(Of String)("UserName")
        UserEmail = row.GetItem(Of String)("UserEmail")
        Active = row.GetItem(Of Boolean)("Active")
        IsAdmin = row.GetItem(Of Boolean)("IsAdmin")
    End Sub

End Class
