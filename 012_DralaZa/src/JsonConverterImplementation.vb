' Converts object graphs to indented JSON and back, using a "TypeName" property as the marker that
' lets Deserialize rebuild typed objects. SerializableObject reduces objects to dictionaries,
' lists and plain values. Serializable types become a map holding their SDL name and properties. A
' StringDictionary(Of T) is tagged "DICTIONARY" with its element type in "DictionaryType".
' ToNetType walks a parsed JToken in reverse, constructing the named type or dictionary and
' converting each value to its target type.
Imports ValmeZo
Imports Sydadex.Sql
Imports Newtonsoft.Json.Linq
Public Class JsonConverterImplementation
  Implements IJsonConverter

  Public Const TypeNamePropertyName = "TypeName"
  Public Const DictionaryTypeName = "DICTIONARY"
  Public Const DictionaryTypeNamePropertyName = "DictionaryType"

  Public Shared SupportedTypes As List(Of Type) = New List(Of Type)(New Type() {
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
                    GetType(UInt32),
                    GetType(UInt16),
                    GetType(UInt64)})

#Region "Convert"

  Function Convert(dt As DataTable) As String Implements IJsonConverter.Convert
    Return dt.ToJsonString
  End Function

  Function Convert(dic As IDictionary) As String Implements IJsonConverter.Convert
    Return Newtonsoft.Json.JsonConvert.SerializeObject(dic, Newtonsoft.Json.Formatting.Indented)
  End Function

  ''' <summary>
  ''' Top-level values stay keyed as given; each JToken value goes through ToNetType, so nested
  ''' arrays become lists and nested objects without a TypeName become Nothing.
  ''' </summary>
  Function Convert(json As String) As StringDictionary(Of Object) Implements IJsonConverter.Convert
    Dim result = Newtonsoft.Json.JsonConvert.DeserializeObject(Of StringDictionary(Of Object))(json)
    For Each key In result.Keys.ToList
      Dim val = result(key)
      If TypeOf val Is JToken Then
        result.AddOrUpdate(key, ToNetType(CType(val, JToken)))
      End If
    Next
    Return result
  End Function

#End Region

  Public Function Serialize(obj As Object) As String Implements IJsonConverter.Serialize
    Dim serlObj = SerializableObject(obj)
    Return Newtonsoft.Json.JsonConvert.SerializeObject(serlObj, Newtonsoft.Json.Formatting.Indented)
  End Function
  Public Function Deserialize(json As String) As Object Implements IJsonConverter.Deserialize
    Dim obj = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JToken)(json)
    Return ToNetType(obj)
  End Function

  Private Function ToNetType(token As JToken) As Object
    If token Is Nothing Then
      Return Nothing

    ElseIf token.Is(Of JValue) Then
      ' Plain JSON values come back as Json.NET stored them, e.g. whole numbers as Long;
      ' CreateFrom later converts them to the target type.
      Return CType(token, JValue).Value

    ElseIf token.Is(Of JArray)() Then
      Return token.Select(Function(t) ToNetType(t)).ToList

    ElseIf token.Is(Of JObject) Then
      Dim obj = CType(token, JObject)
      ' A JSON object with no TypeName property yields Nothing rather than a generic map.
      Dim typeName = CStr(ToNetType(obj.Property(TypeNamePropertyName)?.Value))
      If typeName Is Nothing Then
        Return Nothing
      ElseIf typeName = DictionaryTypeName Then
        Dim dicType = CStr(ToNetType(obj.Property(DictionaryTypeNamePropertyName)?.Value)).StringToType

        If dicType Is Nothing Then Return Nothing

        Dim dic As IDictionary = CType(GetType(StringDictionary(Of )).MakeSpecificType(dicType).InvokeConstructor, IDictionary)
        'Primero resolvemos las properties
        For Each p In obj.Properties
          If p.Name.NotIn(TypeNamePropertyName, DictionaryTypeNamePropertyName) Then
            Dim val = dicType.CreateFrom(ToNetType(p.Value), Nothing)
            ' Keys are stored only as JSON property names, so items that carry a key get it back
            ' here.
            If TypeOf val Is IStringKey Then CType(val, IStringKey).Key = p.Name
            dic.Add(p.Name, val)
          End If
        Next

        If TypeOf dic Is IInitialize Then CType(dic, IInitialize).Initialize()
        Return dic
      Else
        ' Any other TypeName is resolved to a registered type, whose concrete type is constructed
        ' without arguments.
        Dim tipoObj = CurrentDomain.DeserializationSdlType(typeName)
        Dim funcObj = tipoObj.ConcreteType.InvokeConstructor
        ' Properties absent from the JSON or lacking a setter keep whatever the constructor gave
        ' them.
        For Each p In tipoObj.GetSerializableProperties
          Dim oProp = obj.Property(p.Name)
          If oProp IsNot Nothing AndAlso p.SetMethod IsNot Nothing Then
            Dim objVal = ToNetType(oProp.Value)
            p.SetValue(funcObj, p.PropertyType.CreateFrom(objVal, Nothing))
          End If
        Next
        ' Initialize runs only after the properties are set, so it can rely on the restored state.
        If TypeOf funcObj Is IInitialize Then CType(funcObj, IInitialize).Initialize()
        Return funcObj
      End If
    Else
      Return token
    End If
  End Function

  Private Shared Function SerializableObject(item As Object) As Object
    ' item must not be Nothing, because GetType is called before any check.
    Dim tipo = item.GetType.SerializationType

    If TypeOf item Is ICustomSerialize Then
      ' The object returned by SerializeAs is serialized in place of the item, with its own type
      ' marker if it has one.
      Return SerializableObject(CType(item, ICustomSerialize).SerializeAs)

    ElseIf tipo IsNot Nothing Then
      Dim dic As New StringDictionary(Of Object)
      dic.Add(JsonConverterImplementation.TypeNamePropertyName, tipo.SdlName)
      For Each p In tipo.GetSerializableProperties
        Dim val = p.Get(item)
        If p.MustSerializeValue(val) Then
          Dim jVal = JsonConverterImplementation.SerializableObject(val)
          ' Values that reduce to Nothing, such as types matched by no branch, are left out of the
          ' output.
          If jVal IsNot Nothing Then dic.Add(p.Name, jVal)
        End If
      Next
      Return dic

    ElseIf item.GetType.IsSpecificTypeOf(GetType(StringDictionary(Of ))) Then
      Dim dic = CType(item, IDictionary)
      Dim dic0 = New StringDictionary(Of Object)
      Dim dicT = item.GetType.SpecificArgumentType
      dic0.Add(JsonConverterImplementation.TypeNamePropertyName, JsonConverterImplementation.DictionaryTypeName)
      ' Example: a StringDictionary(Of T) holding key "a" becomes
      ' {"TypeName":"DICTIONARY","DictionaryType":T's common name,"a":...}, the shape ToNetType's
      ' dictionary branch reads.
      dic0.Add(JsonConverterImplementation.DictionaryTypeNamePropertyName, dicT.CommonName)
      For Each k In dic.Keys
        Dim jVal = JsonConverterImplementation.SerializableObject(dic(k))
        dic0.Add(CStr(k), jVal)
      Next
      Return dic0
    ElseIf TypeOf item Is DataTable Then
      ' A table is reduced to its row collection, which goes through these checks again.
      Return SerializableObject(DirectCast(item, DataTable).Rows)

    ElseIf TypeOf item Is DataRow Then
      Return DirectCast(item, DataRow).ToDictionary

    ElseIf TypeOf item Is IDictionary Then
      ' Other dictionaries pass through unchanged and without a type marker; this test comes
      ' before the enumerable branch, so they keep their keys.
      Return item

    ElseIf TypeOf item Is System.IO.DirectoryInfo Then
      Return CType(item, System.IO.DirectoryInfo).ToString

    ElseIf item.GetType.IsEnumerableType() Then
      Return CType(item, IEnumerable).Cast(Of Object).Select(
        Function(i) JsonConverterImplementation.SerializableObject(i)).
        ToList.
        NullIfEmpty()

    ElseIf item.GetType.IsEnum Then
      Return item.ToString

    ElseIf item.GetType.IsIn(JsonConverterImplementation.SupportedTypes) Then
      Return item

    ElseIf TypeOf item Is Type Then
      Return CType(item, Type).CommonName

    ElseIf TypeOf item Is Version Then
      Return CType(item, Version).ToString

    Else
      Return Nothing
    End If
  End Function


End Class
