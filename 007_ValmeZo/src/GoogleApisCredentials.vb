' Credentials for Google APIs made of a required name, client email and private key, with the
' private key marked JsonEncrypted and the class using the snake-case-lower naming attribute.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization

<JsonNamingSnakeCaseLowerPolicy, Image(Images16.Google, Images32.Google)>
Public Class GoogleApisCredentials
  Implements IVendorCredentials

  <Required> Property Name As String Implements IVendorCredentials.Name
  <Required> Property ClientEmail As String

  <Required, JsonEncrypted> Property PrivateKey As String

End Class
