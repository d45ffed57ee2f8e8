''' <summary>
''' Lists as CSV the directory groups of the current user; unlike its sibling views it takes no
''' indexed argument.
''' </summary>
<Name(CronoViewName.Active_Directory_My_Groups)>
Public Class ActiveDirectoryMyGroupsCronoView : Inherits ADCronoView

    Public Overrides ReadOnly Property CSV As String
        Get
            Return CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory).ActiveDirectoryMyGroups.ToCsv
        End Get
    End Property

End Class
