Imports System.Runtime.CompilerServices

''' <summary>
''' What ValmeZo's queries, columns and filters ask of an expression, or of a RenreVo text read
''' against a catalog: its code written with or without GUIDs, renamed, atomized for totals, and
''' the business items it names.
''' </summary>
Public Module ExtensionesDeExpresionesDeCatalogo

    ''' <summary>The RenreVo with the GUIDs kept only where two business items share a name.</summary>
    <Extension> Public Function RenreVoWithoutUnnecessaryGuids(expr As IExpression) As String
        Dim config As New Config With {.OutputType = CodeType.RenreVo, .TratamientoDeGuids = TratamientoDeGuidsType.RemoveUnnecessary}
        Return expr.ToExpressionPropia?.Code(config).SQL
    End Function

    ''' <summary>The expression with the columns it names renamed (old name to new name), read against the same catalog.</summary>
    <Extension> Public Function Rename(expr As IExpression, renames As IDictionary(Of String, String)) As IExpression
        If expr Is Nothing Then Return Nothing
        Dim config As New Config With {.OutputType = CodeType.RenreVo}
        For Each kv In renames.EmptyIfNull
            config.RenameDictionary(kv.Key.SinCorchetes) = kv.Value
        Next
        Return expr.ToExpressionPropia.Code(config).SQL.ToExpression(expr.Catalog)
    End Function

    ''' <summary>
    ''' The expression with each aggregate (business items developed into their definitions)
    ''' replaced by a column alias; Bag holds the code of each alias, so that a total is the
    ''' expression evaluated over the totals of those columns.
    ''' </summary>
    <Extension> Public Function AtomizeForAggregation(expr As IExpression) As AtomizedExpression
        Dim config As New Config With {.OutputType = CodeType.RenreVo, .DevelopExpression = True}
        Dim code = expr.ToExpressionPropia.Code(config).SQL
        Return New AtomizedExpression(code, config.Bag, expr.Catalog)
    End Function

    ''' <summary>Whether the expression is a measure (Expression.IsMeasure: an indicator, or made of them).</summary>
    <Extension> Public Function IsMeasureExpression(expr As IExpression) As Boolean
        Return (expr?.ToExpressionPropia?.IsMeasure).GetValueOrDefault
    End Function

    ''' <summary>The business items of the expression's catalog that the expression names, in order, once each.</summary>
    <Extension> Public Function SubBusinessItems(expr As IExpression) As IEnumerable(Of IBusinessItem)
        Dim own = expr?.ToExpressionPropia
        Dim cat = expr?.Catalog
        If own Is Nothing OrElse cat Is Nothing Then Return New IBusinessItem() {}
        Return own.UnaryExpressionsInteriores.
            Select(Function(u) TryCast(u.ExpressionUnaryContent, ColumnName)).
            Where(Function(cn) cn IsNot Nothing).
            Select(Function(cn) cat.GetBusinessItemByNameOrGuid(cn.FullName)).
            Where(Function(bi) bi IsNot Nothing).
            Distinct.ToList
    End Function

    ''' <summary>The RenreVo (a query or an expression) with every business item named by its GUID.</summary>
    <Extension> Public Function AddGuids(cat As ICatalog, renreVo As String) As String
        Return CodeWithGuids(cat, renreVo, TratamientoDeGuidsType.Add)
    End Function

    ''' <summary>The RenreVo with the GUIDs taken out of the names.</summary>
    <Extension> Public Function RemoveGuids(cat As ICatalog, renreVo As String) As String
        Return CodeWithGuids(cat, renreVo, TratamientoDeGuidsType.Remove)
    End Function

    ''' <summary>Two RenreVo texts that name the same business items the same way, whitespace and case aside.</summary>
    <Extension> Public Function AreEquivalent(cat As ICatalog, renreVo1 As String, renreVo2 As String) As Boolean
        If renreVo1 Is Nothing OrElse renreVo2 Is Nothing Then Return renreVo1 Is renreVo2
        Dim normal = Function(s As String) String.Concat(If(CodeWithGuids(cat, s, TratamientoDeGuidsType.Add), s).Where(Function(c) Not Char.IsWhiteSpace(c))).ToUpperInvariant
        Return normal(renreVo1) = normal(renreVo2)
    End Function

    Private Function CodeWithGuids(cat As ICatalog, renreVo As String, tratamiento As TratamientoDeGuidsType) As String
        If String.IsNullOrWhiteSpace(renreVo) Then Return renreVo
        ' A text that can't be read stays as it is written.
        Dim node As ScriptNode
        Try
            node = TryCast(renreVo.ToInstruction, ScriptNode)
        Catch ex As Exception
            Return renreVo
        End Try
        If node Is Nothing Then Return renreVo
        If cat IsNot Nothing Then node.Catalog = cat
        Return node.Code(New Config With {.OutputType = CodeType.RenreVo, .TratamientoDeGuids = tratamiento}).SQL
    End Function

    ''' <summary>Whether the RenreVo transpiles against the catalog.</summary>
    <Extension> Public Function IsTranspilable(renreVo As String, cat As ICatalog) As Boolean
        Try
            renreVo.Transpile(New SharedContext(cat)).ToList()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The alias of the first column of the query that does not transpile on its own against the
    ''' catalog; Nothing when the query transpiles or can't be read.
    ''' </summary>
    <Extension> Public Function ColumnNameWithError(renreVo As String, cat As ICatalog) As String
        If renreVo.IsTranspilable(cat) Then Return Nothing
        Dim query As ISydadexConsulta
        Try
            query = renreVo.ParseSingleSelect(cat)
        Catch ex As Exception
            Return Nothing
        End Try
        For Each col In query.Columns.EmptyIfNull
            If col.Expression IsNot Nothing AndAlso Not $"SELECT {col.Expression.RenreVo}".IsTranspilable(cat) Then Return col.Alias
        Next
        Return Nothing
    End Function

End Module

''' <summary>An expression split for totals (see AtomizeForAggregation).</summary>
Public Class AtomizedExpression

    Friend Sub New(renreVo As String, bag As StringDictionary(Of String), catalog As ICatalog)
        Me.RenreVo = renreVo
        Me.Bag = bag
        Me.Catalog = catalog
    End Sub

    ''' <summary>The expression with each aggregate written as its alias.</summary>
    Public ReadOnly Property RenreVo As String
    ''' <summary>Alias to code of each aggregate.</summary>
    Public ReadOnly Property Bag As StringDictionary(Of String)
    Public ReadOnly Property Catalog As ICatalog

    Public Function ToExpression() As IExpression
        Return RenreVo.ToExpression(Catalog)
    End Function

End Class
