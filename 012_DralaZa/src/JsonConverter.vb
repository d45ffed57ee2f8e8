' Converts object graphs into plain dictionaries, lists and scalars that System.Text.Json can
' write. Types with a serialization type are tagged with a "TypeName" entry, and string
' dictionaries with a "DICTIONARY" tag plus their value type. Clean works the other way: it turns
' parsed JsonElement values back into ObjectDictionary, list and scalar values. The remaining
' members wrap System.Text.Json with indented output and build HTTP responses from serialized
' objects.
Imports System.Data
Imports System.Runtime.CompilerServices
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class JsonConverter
    Implements IStatic

    Public Const TypeNamePropertyName As String = "TypeName"
    Public Const DictionaryTypeName As String = "DICTIONARY"
    Public Const DictionaryTypeNamePropertyName As String = "DictionaryType"

    ''' <summary>
    ''' Values of these exact types pass through the converter unchanged; adding a type here makes
    ''' its values pass through too.
    ''' </summary>
    Public Shared SupportedTypes As New List(Of Type)({
        GetType(String),
        GetType(Boolean),
        GetType(Byte),
        GetType(Integer),
        GetType(Short),
        GetType(Long),
        GetType(Double),
        GetType(Uri),
        GetType(Date),
        GetType(Decimal),
        GetType(UInteger),
        GetType(UShort),
        GetType(ULong)
    })

    Public Shared Function JsonSydadexSerialize(Of T)(obj As T) As String
        ' Serializing as Object makes System.Text.Json use the runtime type of the dictionaries
        ' and lists built here.
        Return JsonSerialize(Of Object)(JsonSerializableObject(obj))
    End Function

    Public Shared Function JsonSerialize(Of T)(obj As T) As String
        Dim options As New JsonSerializerOptions()
        options.WriteIndented = True
        Return System.Text.Json.JsonSerializer.Serialize(Of T)(obj, options)
    End Function

    Public Shared Function JsonDeserialize(Of T)(json As String) As T
        Return System.Text.Json.JsonSerializer.Deserialize(Of T)(json)
    End Function

    Public Shared Function CreateJsonHttpResponse(obj As Object) As Net.Http.HttpResponseMessage
        If TypeOf obj Is Net.Http.HttpResponseMessage Then Return obj
        ' Anything that is not already a response is serialized and sent with status 202 Accepted.
        Return JsonSerialize(obj).ToJsonTextResponse(Net.HttpStatusCode.Accepted)
    End Function

    Public Shared Function Clean(obj As Object) As Object
        ' Example: {"a":[1,2]} becomes an ObjectDictionary whose "a" entry is a list of two
        ' scalars. Non-JsonElement input, and elements that are neither object, scalar nor array,
        ' come back unchanged.
        If TypeOf obj Is JsonElement Then
            Dim e As JsonElement = obj
            If e.ValueKind = JsonValueKind.Object Then
                Dim result As New ObjectDictionary()
                For Each item In e.EnumerateObject()
                    result.Add(item.Name, Clean(item.Value))
                Next
                Return result
            ElseIf e.IsScalar Then
                Return e.GetScalarValue
            ElseIf e.IsArray Then
                Return e.EnumerateArray.Select(Function(item) Clean(item)).ToList
            End If
        End If
        Return obj
    End Function

    Private Shared Function JsonSerializableObject(item As Object) As Object
        Dim serializationType = item.GetType.SerializationType
        ' Branch order matters: a custom replacement is converted first, then tagged types, and
        ' other dictionaries are tested before the general enumerable branch. Anything unmatched
        ' returns Nothing.
        If TypeOf (item) Is ICustomSerialize Then
            Return JsonSerializableObject(DirectCast(item, ICustomSerialize).SerializeAs)
        ElseIf serializationType IsNot Nothing Then
            Dim dic As New StringDictionary(Of Object)
            dic.Add(TypeNamePropertyName, serializationType.SdlName)
            For Each field In serializationType.GetSerializableProperties
                Dim value = field.Get(item)
                If field.MustSerializeValue(value) Then
                    Dim jso = JsonSerializableObject(value)
                    ' Values that convert to Nothing are left out, so the key is absent rather
                    ' than null.
                    If jso IsNot Nothing Then dic.Add(field.Name, jso)
                End If
            Next
            Return dic
        ElseIf item.GetType.IsSpecificTypeOf(GetType(StringDictionary(Of ))) Then
            Dim map As IDictionary = item
            Dim dictionaryType = item.GetType.SpecificArgumentType
            Dim dic As New StringDictionary(Of Object)
            dic.Add(TypeNamePropertyName, DictionaryTypeName)
            ' Example: a StringDictionary(Of Integer) holding "a"=1 gives TypeName "DICTIONARY",
            ' DictionaryType set to Integer's CommonName, and "a" set to 1.
            dic.Add(DictionaryTypeNamePropertyName, dictionaryType.CommonName)
            For Each key In map.Keys
                Dim value = JsonSerializableObject(map.Item(key))
                dic.Add($"{key}", value)
            Next
            Return dic
        ElseIf TypeOf (item) Is DataTable Then
            Return JsonSerializableObject(DirectCast(item, DataTable).Rows)
        ElseIf TypeOf (item) Is DataRow Then
            Return DirectCast(item, DataRow).ToStringDictionary
        ElseIf TypeOf (item) Is IDictionary Then
            Return item
        ElseIf TypeOf (item) Is IO.DirectoryInfo Then
            Return DirectCast(item, IO.DirectoryInfo).ToString
        ElseIf item.GetType.IsEnumerableType Then
            ' An empty sequence becomes Nothing, so an empty list property is omitted from its
            ' parent.
            Return (From i In CType(item, IEnumerable) Select JsonSerializableObject(i)).ToList.NullIfEmpty
        ElseIf item.GetType.IsEnum Then
            ' Enums are written by name, not by number.
            Return item.ToString
        ElseIf item.GetType.IsIn(SupportedTypes) Then
            Return item
        ElseIf TypeOf (item) Is Type Then
            Return DirectCast(item, Type).CommonName
        ElseIf TypeOf (item) Is Version Then
            Return DirectCast(item, Version).ToString
        End If
        Return Nothing
    End Function

End Class
