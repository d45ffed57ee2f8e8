''' <summary>
''' Exposes as CSV the directory groups for GroupName, fetched through the ICronoViewActiveDirectory
''' implementation the current domain creates on each read.
''' </summary>
<Name(CronoViewName.Active_Directory_Groups)>
Public Class ActiveDirectoryGroupsCronoView : Inherits ADCronoView

    <Index(0)> Public Property GroupName As String

    Public Overrides ReadOnly Property CSV As String
        Get
            Return CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory).ActiveDirectoryGroups(GroupName).ToCsv
        End Get
    End Property

End Class
