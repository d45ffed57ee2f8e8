' Generic base for script nodes that form comma-separated lists, holding items in order and
' enumerating them directly. Nuevo builds a list from parser tokens: it takes the first token as
' an existing list and appends the last token's item to it. Code renders each item with the same
' config and joins the results with commas.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql.GoldParser
Friend MustInherit Class ScriptNodeList(Of t)
    Inherits ScriptNode
    Implements IEnumerable(Of t)
    Friend ReadOnly Items As New List(Of t)
    Friend Sub New(primero As t)
        ' A Nothing first item leaves the list empty.
        If primero IsNot Nothing Then Items.Add(primero)
    End Sub
    Friend Sub New(lista As IEnumerable(Of t))
        Items.AddRange(lista)
    End Sub
    Friend Function Count() As Integer
        Return Items.Count
    End Function
    Friend Sub New()
    End Sub
    Friend Shared Function Nuevo(tokens As IEnumerable(Of GoldParser.Token)) As ScriptNodeList(Of t)
        Return Nuevo(tokens.FirstItem(), tokens.LastItem(Of t)())
    End Function
    Private Shared Function Nuevo(lista As ScriptNodeList(Of t), item As t) As ScriptNodeList(Of t)
        ' A Nothing item is skipped, and the list passed in is returned unchanged.
        If item IsNot Nothing Then lista.Items.Add(item)
        Return lista
    End Function
    Friend Overrides Function Code(config As Config) As SqlString
        ' The cast goes through Object because t has no constraint. Items must therefore be
        ' ScriptNodes, or Code fails at this cast.
        Dim nodes As IEnumerable(Of ScriptNode) = CType(CObj(Items), IEnumerable(Of ScriptNode))
        Return String.Join(",", nodes.Select(Function(n) n.Code(config)))
    End Function
    Friend Function FirstOrDefault() As t
        Return Items.FirstOrDefault()
    End Function
    Private Function GetEnumerator1() As IEnumerator(Of t) Implements IEnumerable(Of t).GetEnumerator
        Return Items.GetEnumerator
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function
End Class
