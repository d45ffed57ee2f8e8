''' <summary>
''' Represents iif and its aggregate variants, each holding a search condition with an optional
''' true-part and false-part. Plain iif, and any variant outside SQL, prints as a lowercase function
''' call. In SQL an aggregate variant prints as the aggregate wrapped around a CASE WHEN, and
''' IsAggregate reports which variants do so.
''' </summary>
Class IifValue
    Inherits ExpressionValue

    Private ReadOnly Funcion As IffFunctions
    Friend Search As Expression
    Private ReadOnly TruePart As Expression
    Private ReadOnly FalsePart As Expression

    Public Sub New(ByVal f As IffFunctions, ByVal Search As Expression)
        Funcion = f
        Me.Search = Search
    End Sub

    ''' <summary>
    ''' This overload accepts only a predicate list as the search, with a true-part and no
    ''' false-part.
    ''' </summary>
    Public Sub New(ByVal f As IffFunctions, ByVal Search As PredicateList, ByVal TruePart As Expression)
        Funcion = f
        Me.Search = Search
        Me.TruePart = TruePart
    End Sub

    Public Sub New(ByVal f As IffFunctions, ByVal Search As Expression, ByVal TruePart As Expression, ByVal FalsePart As Expression)
        Funcion = f
        Me.Search = Search
        Me.TruePart = TruePart
        Me.FalsePart = FalsePart
    End Sub

    Public Overrides ReadOnly Property IsAggregate() As Boolean
        Get
            ' Every variant except plain Iif counts as an aggregate.
            Return Funcion <> IffFunctions.Iif
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString

        ' Plain iif and all non-SQL output keep the call form with one to three arguments.
        If Funcion = IffFunctions.Iif Or Not config.IsSql Then
            If TruePart Is Nothing And FalsePart Is Nothing Then
                Return StringUtils.Format("{0}({1})", Funcion.ToString.ToLowerInvariant, CStr(Search.Code(config)))
            ElseIf FalsePart Is Nothing Then
                Return StringUtils.Format("{0}({1},{2})", Funcion.ToString.ToLowerInvariant, CStr(Search.Code(config)), CStr(TruePart.Code(config)))
            Else
                Return StringUtils.Format("{0}({1},{2},{3})", Funcion.ToString.ToLowerInvariant, CStr(Search.Code(config)), CStr(TruePart.Code(config)), CStr(FalsePart.Code(config)))
            End If
        Else
            If TruePart Is Nothing And FalsePart Is Nothing Then
                ' With no parts the CASE yields 1 for matching rows and NULL otherwise, so the
                ' aggregate sees only matching rows.
                Return StringUtils.Format("{0}(CASE WHEN {1} THEN 1 END)", AggregateFunctionName(), CStr(Search.Code(config)))
            ElseIf FalsePart Is Nothing Then
                Return StringUtils.Format("{0}(CASE WHEN {1} THEN {2} END)", AggregateFunctionName(), CStr(Search.Code(config)), CStr(TruePart.Code(config)))
            Else
                Return StringUtils.Format("{0}(CASE WHEN {1} THEN {2} ELSE {3} END)", AggregateFunctionName(), CStr(Search.Code(config)), CStr(TruePart.Code(config)), CStr(FalsePart.Code(config)))
            End If
        End If

    End Function

    Private Function AggregateFunctionName() As String
        ' The last two characters of the enum name are dropped and the rest is lowercased. For
        ' example, a member named SumIf would give "sum".
        Return Funcion.ToString.Left(Funcion.ToString.Length - 2).ToLower
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Dim l As New List(Of Expression)
        ' The search contributes its own subexpressions, not itself, while the parts are added
        ' whole.
        If Search IsNot Nothing Then l.AddRange(Search.Subexpresiones())
        If TruePart IsNot Nothing Then l.Add(TruePart)
        If FalsePart IsNot Nothing Then l.Add(FalsePart)
        Return l
    End Function

End Class
