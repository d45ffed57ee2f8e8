' Turns an ObjectDictionary into a typed object by a JSON round trip: serialize the dictionary,
' then deserialize it to T or to a Type given at runtime.
Imports ValmeZo
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeObjectDictionary

    <Extension>
    Public Function Deserialize(Of T)(dic As ObjectDictionary) As T

        Dim json = dic.JsonSerialize

        Return json.JsonDeserialize(Of T)

    End Function

    <Extension>
    Public Function DeserializeOf(dic As ObjectDictionary, t As Type) As Object

        Dim json = dic.JsonSerialize

        Return json.JsonDeserializeOf(t)

    End Function

End Module
