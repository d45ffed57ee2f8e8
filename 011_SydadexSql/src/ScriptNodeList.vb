' Keeps a typed list of script nodes that enumerates as its items and renders them as
' comma-separated code. Nuevo takes the list already held by the first token and appends the last
' token's item, so repeated calls extend the same list object in place instead of copying it;
' Nothing items are skipped both here and in the single-item constructor.
Imports Sydadex.Sql.GoldParser

Friend MustInherit Class ScriptNodeList(Of T)
  Inherits ScriptNode
  Implements IEnumerable(Of T)

  Friend ReadOnly Items As New List(Of T)

  Friend Sub New(primero As T)
    ' A Nothing first item gives an empty list rather than one holding Nothing.
    If primero IsNot Nothing Then
      Items.Add(primero)
    End If
  End Sub

  Friend Sub New(items As IEnumerable(Of T))
    Me.Items.AddRange(items)
  End Sub

  Friend Function Count() As Integer
    Return Items.Count
  End Function

  Friend Sub New()
  End Sub

  Friend Shared Function Nuevo(tokens As IEnumerable(Of Token)) As ScriptNodeList(Of T)
    ' The first token is expected to carry a ScriptNodeList(Of T); its items are kept and the new
    ' item goes at the end.
    Return Nuevo(CType(tokens.FirstItem, ScriptNodeList(Of T)), tokens.LastItem(Of T))
  End Function

  Private Shared Function Nuevo(lista As ScriptNodeList(Of T), item As T) As ScriptNodeList(Of T)
    If item IsNot Nothing Then
      lista.Items.Add(item)
    End If
    Return lista
  End Function

  Friend Overrides Function Code(config As Config) As SqlString
    ' Casting through Object defers the check to run time; through IEnumerable covariance it holds
    ' when T is a ScriptNode type.
    Dim nodes = CType(CObj(Items), IEnumerable(Of ScriptNode))
    Return String.Join(",", nodes.Select(Function(n) n.Code(config)))
  End Function

  Friend Function FirstOrDefault() As T
    Return Items.FirstOrDefault
  End Function

  Private Function GetEnumeratorOfT() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
    Return Items.GetEnumerator
  End Function

  Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return Items.GetEnumerator
  End Function

End Class
