Public Interface IDataSourceWithExternalCredentials

    ''' <summary>Name of the credentials of the environment the source takes.</summary>
    Property CredentialsName As String

    ''' <summary>
    ''' Credentials are supplied from outside the data source through this call.
    ''' </summary>
    Sub SetCredentials(credentials As IVendorCredentials)

End Interface
