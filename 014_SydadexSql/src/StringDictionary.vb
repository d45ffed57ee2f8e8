''' <summary>
''' Dictionary keyed by strings compared with StringEqualityComparer. The copy constructors re-add
''' every key from the source, and a Nothing typed source gives an empty dictionary.
''' </summary>
Public Class StringDictionary(Of T)
    Inherits Dictionary(Of String, T)
    Public Sub New()
        MyBase.New(New StringEqualityComparer)
    End Sub
    Public Sub New(dic As StringDictionary(Of T))
        Me.New()
        For Each k As String In (dic?.Keys).EmptyIfNull
            MyBase.Add(k, dic(k))
        Next
    End Sub
    Public Sub New(dic As IDictionary(Of String, T))
        Me.New()
        For Each k As String In (dic?.Keys).EmptyIfNull
            MyBase.Add(k, dic(k))
        Next
    End Sub
    ''' <summary>
    ''' Unlike the typed overloads, this one calls dic.Keys directly, so a Nothing dictionary
    ''' throws.
    ''' </summary>
    Public Sub New(dic As IDictionary)
        Me.New()
        AddRange(dic)
    End Sub
    Public Sub AddRange(dic As IDictionary)
        For Each k In dic.Keys
            ' Keys that the comparer treats as equal make Add throw ArgumentException.
            MyBase.Add(k, dic(k))
        Next
    End Sub
    ''' <summary>
    ''' Eval delegates to GetIfExists and can be overridden by subclasses.
    ''' </summary>
    Overridable Function Eval(key As String) As Object
        Return Me.GetIfExists(key)
    End Function

End Class
