''' <summary>
''' Holds an ordered list of script nodes and gives it three forms: its script text in parentheses,
''' a runtime list from evaluating every child, and a list of the DataValue children's node values.
''' Both list-building paths return a list typed to the element type when all values share one
''' runtime type; otherwise they return the untyped list.
''' </summary>
Friend Class ListValue
    Inherits DataValue
    Implements IEnumerable(Of ScriptNode)
    Public Overloads Function CreateList(config As Config) As Object
        ' Only DataValue children count, and null node values are skipped, so the result may be
        ' shorter than Items.
        Dim li = Items.Where(Function(i) TypeOf i Is DataValue).Select(Function(i) i.NodeValue(config)).SkipNulls.ToList
        Dim types = li.Where(Function(v) v IsNot Nothing).Select(Function(v) v.GetType).Distinct.ToList
        ' For example, values 1 and 2 share Integer and give a List(Of Integer), while 1 and "a"
        ' give the plain list. An empty list has zero types and is returned as is.
        If types.Count = 1 Then
            Dim genericlisttype = GetType(List(Of)).MakeSpecificType(types.Single)
            Dim genericlist = CType(Activator.CreateInstance(genericlisttype), IList)
            li.ForEach(Sub(i) genericlist.Add(i))
            Return genericlist
        End If
        Return li
    End Function

    Friend ReadOnly Items As New List(Of ScriptNode)

    Friend Sub New()
    End Sub

    Friend Sub New(primero As ScriptNode)
        ' A null first node is ignored rather than stored.
        If primero IsNot Nothing Then Items.Add(primero)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim strs As New List(Of String)
        Dim hasgeneric As Boolean = False
        For Each item In Items
            If TypeOf item Is GenericObjectValue Then hasgeneric = True
            strs.Add(item.Code(config).TrimCrLf)
        Next
        ' If every item renders on one line and none is a GenericObjectValue, the result is
        ' "(a,b)"; otherwise each item goes on its own line.
        If strs.TrueForAll(Function(s) s.Lineas.Count = 1) And Not hasgeneric Then
            Return $"{strs.Join(",")}".Entreparentesis
        End If
        Return $"{strs.Join(",
    ")}".Entreparentesis
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

    Public Function GetEnumerator() As IEnumerator(Of ScriptNode) Implements IEnumerable(Of ScriptNode).GetEnumerator
        Return Items.GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        ' An empty list evaluates to an empty list, not to Undefined.
        If Items.Count = 0 Then Return New List(Of Object)
        ' If any child is not evaluable, or any child evaluates to Undefined, the whole list is
        ' Undefined.
        If Items.TrueForAll(Function(v) TypeOf v Is IEvaluable) Then
            Dim values = Items.Select(Function(i) CType(i, IEvaluable)).Select(Function(i) i.Evaluate(config)).ToList
            If values.Any(Function(v) v Is Undefined.Value) Then
                Return Undefined.Value
            Else
                Dim tipos = values.Select(Function(v) v.GetType).Distinct
                ' One shared runtime type gives a list built for that type; mixed types fall
                ' through to the plain list.
                If tipos.Count = 1 Then Return tipos.Single.CreateList(values)
            End If
            Return values
        End If
        Return Undefined.Value
    End Function

    Friend Overrides Function ExpressionList(config As Config) As IEnumerable(Of IExpression)
        Return Items.OfType(Of IExpression)
    End Function

End Class
