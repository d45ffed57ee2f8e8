' Holds one named set of Amazon AWS credentials as vendor credentials. The name and mode are
' required, and the secret key is marked for encrypted JSON storage.
Imports System.ComponentModel.DataAnnotations

<JsonNamingSnakeCaseLowerPolicy>
<Image(Images16.AmazonAws, Images32.AmazonAws)>
Public Class AmazonCredentials
    Implements IVendorCredentials

    <Required> Public Property Name As String Implements IVendorCredentials.Name
    <Required> Public Property Mode As AmazonCredentialsMode
    Public Property AccessKey As String
    <JsonEncrypted> Public Property SecretKey As String
    Public Property Region As String
    Public Property ProfileName As String
End Class
