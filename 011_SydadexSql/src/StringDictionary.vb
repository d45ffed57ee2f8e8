''' <summary>
''' Dictionary keyed by strings under StringEqualityComparer, with constructors that copy another
''' dictionary's entries. Copies go through Add, so two source keys that the comparer treats as
''' equal make the constructor throw.
''' </summary>
Public Class StringDictionary(Of T)
  Inherits Dictionary(Of String, T)

  Public Sub New()
    MyBase.New(New StringEqualityComparer)
  End Sub

  Public Sub New(dic As StringDictionary(Of T))
    Me.New
    ' A Nothing source gives an empty dictionary.
    For Each key In (dic?.Keys).EmptyIfNull
      MyBase.Add(key, dic(key))
    Next
  End Sub

  Public Sub New(dic As IDictionary(Of String, T))
    Me.New
    For Each key In (dic?.Keys).EmptyIfNull
      MyBase.Add(key, dic(key))
    Next
  End Sub

  Public Sub New(dic As IDictionary)
    Me.New
    AddRange(dic)
  End Sub

  Public Sub AddRange(dic As IDictionary)
    ' Each key is converted with CStr and each value with CType, so a value not convertible to T
    ' throws.
    For Each key As Object In dic.Keys
      MyBase.Add(CStr(key), CType(dic(key), T))
    Next
  End Sub

  Public Overridable Function Eval(key As String) As Object
    Return Me.GetIfExists(key)
  End Function

End Class

''' <summary>
''' Equality is decided by EsIgualA, while hashing uses the invariant upper-case form of the string.
''' </summary>
Public Class StringEqualityComparer
  Implements IEqualityComparer(Of String)

  Public Overloads Function Equals(x As String, y As String) As Boolean Implements IEqualityComparer(Of String).Equals
    Return x.EsIgualA(y)
  End Function

  Public Overloads Function GetHashCode(obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
    ' A Nothing key throws here, so Nothing cannot be used as a key in collections that hash with
    ' this comparer.
    Return obj.ToUpperInvariant.GetHashCode
  End Function

End Class
