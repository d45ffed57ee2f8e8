''' <summary>
''' Holds a window specification made of an optional ForEach clause and an optional OVER clause. It
''' renders them space-joined as SQL and exposes the columns and expressions they involve. The
''' effective ordering comes from the OVER clause's order-by, or from the ForEach expressions when
''' there is no order-by. ExpresionesForEachClause reads the owning FunctionValue two levels up the
''' Padre chain.
''' </summary>
Friend Class WindowArgument
    Inherits ScriptNode
    Friend ReadOnly ForEach As ForEachClause
    Friend ReadOnly OverClause As OverWindowClause
    Sub New(fr As ForEachClause, overWindow As OverWindowClause)
        Me.ForEach = fr
        Me.OverClause = overWindow
    End Sub
    Public ReadOnly Property HasWindow As Boolean
        Get
            ' True when a ForEach exists or the OVER clause has a definition. ByDefaultFalse turns
            ' a missing OVER clause into False.
            Return ForEach IsNot Nothing Or (OverClause?.HasDefinition).ByDefaultFalse
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        ' Absent clauses are dropped, so a lone ForEach or OVER renders without stray spaces.
        Dim values As IEnumerable(Of ScriptNode) = {ForEach, OverClause}.SkipNulls.Cast(Of ScriptNode)
        Dim strs = values.Select(Function(sn) sn.Code(config))
        Return String.Join(" ", strs)

    End Function

    Public Function Campos() As IEnumerable(Of ITableColumn)
        Dim ret = New List(Of ITableColumn)
        ' Columns are gathered from the ForEach clause and the OVER order-by. Either may be
        ' missing and then contributes nothing.
        ret.AddRange((ForEach?.Campos).EmptyIfNull)
        ret.AddRange((OverClause?.OrderBy?.Campos).EmptyIfNull)
        Return ret
    End Function

    Friend Function CamporOrderByEfectivos(config As Config) As IEnumerable(Of String)
        Dim obl = OverClause?.OrderBy

        If obl Is Nothing Then
            ' With no order-by, the ForEach expressions serve as the order, so this path needs
            ' ForEach to be set.
            Return ForEach.Expresiones.Select(Function(d) d.Code(config).Trim)
        Else
            Return obl.Items.Select(Function(i) i.OrderOverSQL(config))
        End If
    End Function

    Friend Function ExpresionesForEachClause() As IEnumerable(Of Expression)
        Dim ret As New List(Of Expression)
        ' The grandparent node is cast to FunctionValue. Its first argument is added only when
        ' IntraIndicadores finds nothing inside it. The ForEach expressions follow.
        Dim arg1 = CType(Padre.Padre, FunctionValue).FunctionArguments.ArgList.FirstOrDefault
        If arg1 IsNot Nothing Then
            Dim indicadores = arg1.Expression.IntraIndicadores()
            If indicadores.Count = 0 Then ret.Add(arg1.Expression)
        End If
        If Me.ForEach IsNot Nothing Then ret.AddRange(Me.ForEach.Expresiones)
        Return ret
    End Function
End Class
