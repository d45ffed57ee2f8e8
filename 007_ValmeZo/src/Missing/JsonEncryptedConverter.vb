Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Text.Json.Serialization.Metadata

''' <summary>
''' The converter of JsonEncryptedAttribute. A converter that reads needs Utf8JsonReader (a ref struct), which VB can
''' not declare, so this factory hands the value to System.Text.Json's own string converter, as SydadexJsonEnumConverter
''' hands enums to JsonStringEnumConverter: the secret is written and read as plain text (NOT encrypted).
''' </summary>
Public Class JsonEncryptedConverter
    Inherits JsonConverterFactory

    Public Overrides Function CanConvert(typeToConvert As Type) As Boolean
        Return typeToConvert Is GetType(String)
    End Function

    Public Overrides Function CreateConverter(typeToConvert As Type, options As JsonSerializerOptions) As System.Text.Json.Serialization.JsonConverter
        Return JsonMetadataServices.StringConverter
    End Function

End Class
