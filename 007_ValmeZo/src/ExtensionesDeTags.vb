' Reads typed settings from string-keyed tag dictionaries. Eval converts a raw entry to the
' requested type through CreateFrom, and the Is and Visible helpers build on it, using a default
' when the key is absent. Name and Existe also accept a null dictionary and then give Nothing or
' False.
Imports Sydadex.Sql

Public Module ExtensionesDeTags

    <Runtime.CompilerServices.Extension>
    Public Function Name(tags As Dictionary(Of String, Object)) As String
        Return If(tags?.ContainsKey("name"), CStr(tags("name")), Nothing)
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function Existe(tags As Dictionary(Of String, Object), key As String) As Boolean
        Return If(tags?.ContainsKey(key), False)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Eval(Of T)(tags As StringDictionary(Of Object), key As String) As T
        Dim Value = tags.Eval(key)
        Return CreateFrom(GetType(T), Value)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function [Is](tags As StringDictionary(Of Object), key As String, Optional predetminado As Boolean = False) As Boolean
        ' A missing key gives predetminado; a present key must convert to Boolean, whatever the
        ' default is.
        Return If(Not tags.ContainsKey(key), predetminado, tags.Eval(Of Boolean)(key))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function [Is](tags As StringDictionary(Of Object), key As String, values As String) As Boolean
        Return tags.ContainsKey(key) AndAlso values.EsIgualA(tags(key).ToString)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Eval(Of T)(tags As StringDictionary(Of Object), key As String, predeterminado As T) As T
        Dim Value = tags.Eval(key)
        Value = CreateFrom(GetType(T), Value)
        ' Value is held as Object, so for a value type T a converted zero or False is not Nothing
        ' and is returned instead of predeterminado.
        Return If(Value Is Nothing, predeterminado, Value)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Visible(tags As StringDictionary(Of Object)) As Boolean
        ' Visibility is on by default: only an explicit entry that converts to False hides the
        ' item.
        Return Not tags.ContainsKey("visible") OrElse tags.Eval(Of Boolean)("visible")
    End Function
End Module
