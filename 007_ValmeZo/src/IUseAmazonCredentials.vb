''' <summary>
''' Marks objects that carry an AmazonCredentials value.
''' </summary>
Public Interface IUseAmazonCredentials
    Property Credentials As AmazonCredentials
End Interface
