' Settings of an AI assistant; its API key is marked for encrypted serialization.
Imports Sydadex.Sql


<SDL("AI ASSISTANT")>
Public Interface IChatAssistant
    <SerializeEncryptedAttrribute()> Property ApiKey As String
    Property CatalogLocation As String
    Property Skill As String
    Property IsEnabled As Boolean

End Interface
