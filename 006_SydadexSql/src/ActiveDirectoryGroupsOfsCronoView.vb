''' <summary>
''' Lists as CSV the groups of the directory user in UserName, fetched through the
''' ICronoViewActiveDirectory implementation the current domain creates.
''' </summary>
<Name(CronoViewName.Active_Directory_Groups_Of)>
Public Class ActiveDirectoryGroupsOfsCronoView : Inherits ADCronoView
    <Index(0)> Public Property UserName As String

    Public Overrides ReadOnly Property CSV As String
        Get
            Return CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory).ActiveDirectoryUserGroups(Me.UserName).ToCsv
        End Get
    End Property

End Class
