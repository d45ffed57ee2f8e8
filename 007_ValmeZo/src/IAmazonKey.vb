' Amazon credentials given as an access key and a secret key, or as anonymous access, tagged
' AMAZON KEY.
Imports Sydadex.Sql

<SDL("AMAZON KEY", SerializationModes.IgnoreSecrets)>
Public Interface IAmazonKey
    Inherits IAmazonCredentials

    <DontSerializeDefaultValue, DefaultValue(False)>
    Property UseAnonymousAccess As Boolean
    Property AccessKey As String
    Property SecretKey As String

End Interface
