Public Interface IDataSourceWithExternalCredentials

    ''' <summary>
    ''' Credentials are supplied from outside the data source through this call.
    ''' </summary>
    Sub SetCredentials(credentials As IVendorCredentials)

End Interface
