''' <summary>
''' Holds a sequence of assistant info objects under a single Assistants property.
''' </summary>
<JsonNamingCamelCasePolicy> Public Class AssistantsResponse
    Public Property Assistants As IEnumerable(Of ChatAssistantInfo)
End Class
