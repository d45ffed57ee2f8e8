' Common base for the Amazon credential kinds, identified only by a name.
#Region "Imports"

#End Region

Public Interface IAmazonCredentials
    Property Name As String
End Interface
