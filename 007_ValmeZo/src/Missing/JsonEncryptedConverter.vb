Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Text.Json.Serialization.Metadata
Imports Sydadex.Sql

''' <summary>
''' The converter of JsonEncryptedAttribute. A converter that reads needs Utf8JsonReader (a ref struct), which VB can
''' not declare, so the encryption is done by EncryptMarkedProperties, the JsonTypeInfo modifier that
''' Device.JsonSerializerOptions adds: it takes this converter off each marked member and writes the member's text
''' encrypted (with the code's own Encryption and its default key, as the SDL's ENCRYPTED TEXT) and reads it
''' decrypted. Options without that modifier reach this factory, which hands the text to System.Text.Json's own
''' string converter unchanged.
''' </summary>
Public Class JsonEncryptedConverter
    Inherits JsonConverterFactory

    Public Overrides Function CanConvert(typeToConvert As Type) As Boolean
        Return typeToConvert Is GetType(String)
    End Function

    Public Overrides Function CreateConverter(typeToConvert As Type, options As JsonSerializerOptions) As System.Text.Json.Serialization.JsonConverter
        Return JsonMetadataServices.StringConverter
    End Function

    ''' <summary>
    ''' The resolver of Device.JsonSerializerOptions: the default one with EncryptMarkedProperties as its modifier.
    ''' </summary>
    Public Shared Function TypeInfoResolver() As IJsonTypeInfoResolver
        Dim resolver As New DefaultJsonTypeInfoResolver
        resolver.Modifiers.Add(AddressOf EncryptMarkedProperties)
        Return resolver
    End Function

    ''' <summary>
    ''' Each text member marked JsonEncrypted is written encrypted and read decrypted; Nothing stays null.
    ''' </summary>
    Public Shared Sub EncryptMarkedProperties(typeInfo As JsonTypeInfo)
        For Each p In typeInfo.Properties
            If p.PropertyType IsNot GetType(String) OrElse p.AttributeProvider Is Nothing OrElse
               Not p.AttributeProvider.IsDefined(GetType(JsonEncryptedAttribute), True) Then Continue For
            p.CustomConverter = Nothing
            Dim getter = p.Get
            Dim setter = p.Set
            If getter IsNot Nothing Then p.Get = Function(obj) CStr(getter(obj))?.Encrypt
            If setter IsNot Nothing Then p.Set = Sub(obj, value) setter(obj, CStr(value)?.Decrypt)
        Next
    End Sub

End Class
