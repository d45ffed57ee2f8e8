Imports Sydadex.Sql

''' <summary>
''' An item of an OpenAI response's output, read by its "type": a "message" is an OutputMessage; other kinds
''' (reasoning, tool calls) are not read.
''' </summary>
<Text.Json.Serialization.JsonPolymorphic(TypeDiscriminatorPropertyName:="type", IgnoreUnrecognizedTypeDiscriminators:=True)>
<Text.Json.Serialization.JsonDerivedType(GetType(OpenAiClient.OutputMessage), "message")>
Public Interface IOutputItem
    Property Id As String
End Interface
