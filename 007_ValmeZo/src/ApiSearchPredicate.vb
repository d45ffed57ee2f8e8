' Turns tokens of the form parameter, operator, value into a search predicate. The tokens are
' matched against the known search parameters, and RenreVo renders the predicate as SQL condition
' text.
Imports Sydadex.Sql

Public Class ApiSearchPredicate
    Public Property Param As ApiSearchParameter
    Public Property [Operator] As ApiSearchOperators
    Public Property Value As String
    ''' <summary>
    ''' Missing tokens become empty, tokens after the third are ignored, an unknown name leaves
    ''' Param as Nothing, and an unparseable operator becomes None.
    ''' </summary>
    Public Sub New(tokens As List(Of String), params As IEnumerable(Of ApiSearchParameter))
        Dim token0 = tokens.FirstOrDefault.EmptyIfNull
        Dim token1 = tokens.Skip(1).FirstOrDefault.EmptyIfNull

        Me.Param = params.Where(Function(p) p.Name.EsEquivalente(token0)).FirstOrDefault
        Me.Operator = token1.ToEnum(Of ApiSearchOperators)(ApiSearchOperators.None)
        Me.Value = tokens.Skip(2).FirstOrDefault.EmptyIfNull

    End Sub

    Public ReadOnly Property IsValid As Boolean
        Get
            ' Invalid when no parameter matched, no operator was parsed, or a null check carries a
            ' value.
            If Me.Param Is Nothing Or Me.Operator = ApiSearchOperators.None Then Return False
            If Me.Operator = ApiSearchOperators.Isnull And Not Me.Value.IsNullOrEmpty Then Return False
            If Me.Operator = ApiSearchOperators.IsNotNull And Not Me.Value.IsNullOrEmpty Then Return False

            Return True
        End Get
    End Property

    Public ReadOnly Property RenreVo As String
        Get
            If Me.Operator = ApiSearchOperators.Isnull Then
                Return $"{Me.Param.ColumnName} IS NULL".NoTranslate
            ElseIf Me.Operator = ApiSearchOperators.IsNotNull Then
                Return $"{Me.Param.ColumnName} IS NOT NULL".NoTranslate
            ElseIf Me.Operator = ApiSearchOperators.In Then
                ' The value is split on commas, and each item is single-quoted for text
                ' parameters, so a,b gives ('a','b').
                Dim values = Me.Value.Split(",").Select(Function(v) If(Me.Param.IsText, v.EntrecomillaSimple, v))
                Return $"{Me.Param.ColumnName}{Me.Operator.DescriptionAttribute} ({values.JoinComma})"
            Else
                ' For text parameters, existing quotes are stripped before single quotes are
                ' added, so quotes are never doubled.
                Dim value = If(Me.Param.IsText, Me.Value.QuitaComillas.EntrecomillaSimple, Me.Value)
                Return $"{Me.Param.ColumnName}{Me.Operator.DescriptionAttribute}{value}"
            End If
        End Get
    End Property

End Class
