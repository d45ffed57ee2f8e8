' Credential types serialized with System.Text.Json as one polymorphic shape. A "type" property
' with the value google, amazon or github selects the concrete class, and the naming-policy
' attribute applies camel case.
Imports System.Text.Json.Serialization

<JsonPolymorphic(TypeDiscriminatorPropertyName:="type")>
<JsonDerivedType(GetType(GoogleApisCredentials), "google")>
<JsonDerivedType(GetType(AmazonCredentials), "amazon")>
<JsonDerivedType(GetType(GitHubCredentials), "github")>
<JsonNamingCamelCasePolicy>
Public Interface IVendorCredentials
    Property Name As String '{Amazon, Brain, Dropbox, GitHub, GoogleApis, Microsoft, Transifex, Twilio}

End Interface
