' Dictionary helpers for reading values with defaults, building nested key/value trees, converting
' to other collection types, and turning key/value pairs into SQL text or SQL variables. For SQL,
' ValueSql serializes a value, ToAssignationString builds "key=value", ToPredicateString switches
' to IS NULL for missing values, and ToRenreVoPredicate joins all of them with JoinANDLines.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Public Module ExtensionesDeDictionary
    <Extension>
    Public Function AllKeys(Of T1, T2)(dic As Dictionary(Of T1, T2)) As IEnumerable(Of T1)
        Return dic.Keys.Select(Function(x) x)
    End Function

    <Extension>
    Public Function ItemOrNothing(Of T)(dic As StringDictionary(Of T), key As String) As T
        ' Both lookup and read go through the base Dictionary members; a missing key gives the
        ' default of T, Nothing for references or zero for value types.
        If DirectCast(dic, Dictionary(Of String, T)).ContainsKey(key) Then
            Return DirectCast(dic, Dictionary(Of String, T))(key)
        Else
            Return Nothing
        End If
    End Function

    <Extension>
    Public Function GetIfExists(Of TKey, TValue)(dic As IDictionary(Of TKey, TValue),
                                                 key As TKey,
                                                 defaultValue As TValue) As TValue
        ' A Nothing dictionary also yields defaultValue instead of throwing.
        If dic IsNot Nothing AndAlso dic.ContainsKey(key) Then
            Return dic(key)
        Else
            Return defaultValue
        End If
    End Function

    <Extension>
    Public Function ToAssignationString(keyValuePair As KeyValuePair(Of String, Object)) As String
        Dim encorched = keyValuePair.Key.EncorchetaSiToca
        Return String.Format("{0}={1}", encorched, keyValuePair.ValueSql)
    End Function

    <Extension>
    Public Function ValueSql(keyValuePair As KeyValuePair(Of String, Object)) As String
        Dim o = keyValuePair.Value
        If o Is Nothing Then
            ' Nothing becomes DBNull so both serialize the same way.
            o = DBNull.Value
        End If
        Return SydadexConvert.SydadexSerialize(o)
    End Function

    <Extension>
    Private Function ToPredicateString(keyValuePair As KeyValuePair(Of String, Object)) As String
        Dim o = keyValuePair.Value
        ' SQL "= NULL" never matches, so missing values need IS NULL.
        If o Is Nothing Or o Is DBNull.Value Then
            Dim encorched = keyValuePair.Key.EncorchetaSiToca
            Return String.Format("{0} IS NULL", encorched)
        Else
            Return keyValuePair.ToAssignationString
        End If
    End Function

    <Extension>
    Public Function ToRenreVoPredicate(dic As StringDictionary(Of Object)) As String
        Return dic.Select(Function(kv) kv.ToPredicateString).JoinANDLines()
    End Function

    <Extension>
    Public Function GetItem(Of T)(dic As StringDictionary(Of Object), key As String) As T
        If DirectCast(dic, Dictionary(Of String, Object)).ContainsKey(key) Then
            ' CType throws InvalidCastException when the stored value can't be converted to T.
            Return CType(DirectCast(dic, Dictionary(Of String, Object))(key), T)
        Else
            Return Nothing
        End If
    End Function

    <Extension>
    Public Function GetArray(Of T)(dic As StringDictionary(Of Object), key As String) As IEnumerable(Of T)
        ' The stored value must already convert to IEnumerable(Of T); elements are not converted
        ' one by one.
        Return GetItem(Of IEnumerable(Of T))(dic, key)
    End Function

    <Extension>
    Public Function AddDictionary(dic As Dictionary(Of String, Object), dicName As String) As Dictionary(Of String, Object)
        Dim newDic As New Dictionary(Of String, Object)
        ' Add throws on a duplicate name; the new child is returned so the caller can fill it
        ' after it has been linked in.
        dic.Add(dicName, newDic)
        Return newDic
    End Function

    <Extension>
    Public Sub AddIfNotNull(dic As Dictionary(Of String, Object), key As String, value As Boolean?)
        If value.HasValue Then
            ' Stores the unwrapped Boolean, so readers get a Boolean, not a Boolean?.
            dic.Add(key, value.Value)
        End If
    End Sub

    <Extension>
    Public Sub AddIfNotNull(dic As Dictionary(Of String, Object), key As String, value As Object)
        If value IsNot Nothing Then
            dic.Add(key, value)
        End If
    End Sub

    <Extension>
    Public Function AddListOfDictionaries(dic As Dictionary(Of String, Object), dicName As String) As List(Of Dictionary(Of String, Object))
        Dim newDic As New List(Of Dictionary(Of String, Object))
        dic.Add(dicName, newDic)
        Return newDic
    End Function

    <Extension>
    Public Function ToNameValueCollection(dic As Dictionary(Of String, String)) As Specialized.NameValueCollection
        Dim c As New Specialized.NameValueCollection
        For Each kvp In dic.EmptyIfNull
            c.Add(kvp.Key, kvp.Value)
        Next
        Return c
    End Function

    <Extension>
    Public Function ToFormUrlEncodedContent(values As IEnumerable(Of KeyValuePair(Of String, String))) As Net.Http.HttpContent
        Return New Net.Http.FormUrlEncodedContent(values)
    End Function

    <Extension>
    Public Function ToSqlVariables(dic As StringDictionary(Of Object)) As List(Of ISqlVariable)
        Dim variables As New List(Of ISqlVariable)
        For Each kvp As KeyValuePair(Of String, Object) In dic.EmptyIfNull
            Dim sydadexVariable = SydadexConvert.CreateExpression(kvp.Value)
            ' Each key becomes the variable name, and its value becomes the expression
            ' CreateExpression builds.
            variables.Add(New SqlVariable(kvp.Key, sydadexVariable))
        Next
        Return variables
    End Function

    <Extension>
    Public Function ToStringStringDictionary(dic As IDictionary) As Dictionary(Of String, String)
        Dim newDic As New Dictionary(Of String, String)
        ' Every key must be a String and every value non-null, or the cast or ToString throws.
        For Each key As String In dic.Keys
            newDic.Add(key, dic(key).ToString)
        Next
        Return newDic
    End Function

    <Extension>
    Public Iterator Function IteratorValues(Of T)(dic As IDictionary) As IEnumerable(Of T)
        ' Lazy: values are cast to T only as the caller enumerates, so a bad value throws at that
        ' point.
        For Each value As T In dic.Values
            Yield value
        Next
    End Function
End Module
