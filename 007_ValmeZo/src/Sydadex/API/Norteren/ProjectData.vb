' Holds a project's details along with two nested lists, its recent events and its followers.
' Every member is an auto-property with no logic, so the values are whatever a caller or
' deserializer assigns.
Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
    Public Class ProjectData

        Public Property Id As String
        Public Property Code As String
        Public Property Name As String
        Public Property ShortName As String
        Public Property Description As String

        Public Property TimeZone As String

        Public Property IsPrivate As Boolean
        Public Property Owner As String
        Public Property OwnerId As String
        Public Property IsOwned As Boolean

        Public Property GithubOwner As String
        Public Property RepositoryName As String
        Public Property RepositoryLocation As String

        Public Property SupportUrl As String

        Public Property Server As String

        ''' <summary>
        ''' Both collections are Nothing until assigned, and as IEnumerable they may be lazy
        ''' sequences that run again on each enumeration.
        ''' </summary>
        Public Property LastEvents As IEnumerable(Of ProjectData_LastEvents)
        Public Property Followers As IEnumerable(Of ProjectData_Followers)

    End Class

    Public Class ProjectData_Followers

        Public Property Follower As String
        Public Property Name As String
        Public Property Mail As String
        ''' <summary>
        ''' A String rather than the UserRole enum, so any text is accepted and no conversion
        ''' happens here.
        ''' </summary>
        Public Property UserRole As String

    End Class
    Public Class ProjectData_LastEvents

        Public Property Id As String
        Public Property TimeZone As String
        Public Property Name As String
        ''' <summary>
        ''' The dates and Duration are nullable and independent, so Duration is never computed from
        ''' StartDate and EndDate.
        ''' </summary>
        Public Property StartDate As DateTimeOffset?
        Public Property EndDate As DateTimeOffset?
        Public Property Status As String
        Public Property Duration As Decimal?

    End Class
End Namespace
