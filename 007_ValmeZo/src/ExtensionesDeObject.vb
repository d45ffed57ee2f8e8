' General helpers on arbitrary values: equality, formatting, expression building, membership,
' memoized values, deserialization by detected format, and reflection-based property copying. Most
' do a small check and then forward to a library routine. NotIn is simply In negated.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeObject

  <Extension>
  Public Function IsEqual(v1 As Object, v2 As Object) As Boolean
    ' Two Nothings are equal. A value type never equals a reference type. Reference types other
    ' than String compare by identity, while value types and strings use Equals.
    If v1 Is Nothing And v2 Is Nothing Then Return True
    If v1 Is Nothing Or v2 Is Nothing Then Return False
    If v1.GetType.IsClass <> v2.GetType.IsClass Then Return False
    If v1.GetType.IsClass AndAlso Not TypeOf v1 Is String Then Return v1 Is v2
    Return v1.Equals(v2)
  End Function

  <Extension>
  Public Function Formatear(ByVal obj As Object, ByVal pattern As String, ByVal type As Type) As String
    If obj Is Nothing Then
      Return Nothing
    Else
      ' A string passed with a DateTime type is parsed first, so a date pattern such as "{0:yyyy}"
      ' also works on textual dates.
      If type Is GetType(DateTime) AndAlso TypeOf obj Is String Then obj = Date.Parse(obj)
      Return String.Format(pattern, obj)
    End If
  End Function


  <Extension>
  Public Function CreateExpression(ByVal obj As Object) As IExpression
    ' Called as a function: on an Object an extension method is not found (late binding).
    Return SydadexSerialize(obj).ToExpression(Nothing)
  End Function
#Region "Colecciones"

  <Extension>
  Public Function [In](Of T)(ByVal item As T, ByVal list As IEnumerable(Of T)) As Boolean
    Return list.Contains(item)
  End Function

  <Extension>
  Public Function NotIn(Of T)(e As T, values As IEnumerable(Of T)) As Boolean
    Return Not e.In(values)
  End Function

  <Extension>
  Public Function TryGetOnce(Of T)(instance As T, action As Func(Of Object), <CallerMemberName> Optional name As String = Nothing) As Object
    Return InstanceMemorizer(Of T).TryGetOnce(instance, action, name)
  End Function

#End Region


  <Extension>
  Public Function SmartDeserialize(Of T)(serialized As String) As T
    Dim result As T

    ' A leading "{" selects JSON; any other first character selects the Sydadex format.
    If serialized.FirstCharacter = "{" Then
      result = serialized.JsonDeserialize(Of T)
    Else
      result = serialized.SydadexDeserialize(Of T)
    End If

    Return result
  End Function


  <Extension>
  Public Sub CopyPropertiesFrom(target As Object, source As Object)
    If target Is Nothing Then Exit Sub
    ' Properties are matched on identical name and type. A property without such a match on the
    ' other object is skipped.
    For Each targetProperty In source.GetType.GetProperties

      Dim sourceProperty = target.GetType.GetProperties.
        Where(Function(p) p.Name = targetProperty.Name AndAlso p.PropertyType Is targetProperty.PropertyType).
        FirstOrDefault

      If sourceProperty Is Nothing Then Continue For

      Dim sourceValue = targetProperty.Get(source)
      sourceProperty.SetValue(target, sourceValue)
    Next
  End Sub

End Module
