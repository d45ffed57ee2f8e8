' Classifies filter operators and turns them into condition text. The Es* predicates group
' operators by how many operands they take, and MinimoSubInstrucciones and
' TieneMaximoDeInstrucciones expose those counts to callers. Pattern maps each operator to a
' composite format string, which ApplyPatternTo fills with operand expressions. Description maps
' an operator to a localized label from Language.Literals.
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql

Partial Public Module ExtensionesDeTiposOperador

    <Runtime.CompilerServices.Extension>
    Public Function EsSimple(op As OperatorType) As Boolean
        Return op = OperatorType.Equal Or op = OperatorType.Distinct
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EsEspecial(op As OperatorType) As Boolean
        ' An operator is special when it is a THAT form or a subquery form, as judged by
        ' EsSubConsulta.
        Return EsQue(op) Or EsSubConsulta(op)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EsQue(op As OperatorType) As Boolean
        Return op = OperatorType.That Or op = OperatorType.ThatNot
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EsEntre(op As OperatorType) As Boolean
        Return op = OperatorType.Between
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EsSinInstrucciones(op As OperatorType) As Boolean
        ' None sits with the null tests because its pattern has only the {0} subject and takes no
        ' further operand.
        Return op = OperatorType.IsNull Or op = OperatorType.IsNotNull Or op = OperatorType.None
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TieneMaximoDeInstrucciones(op As OperatorType) As Boolean
        ' Every operator except list ones, as judged by EsLista, has an upper bound on operands;
        ' list operators accept any number.
        Return Not EsLista(op)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MinimoSubInstrucciones(op As OperatorType) As Int32
        ' Between is checked first and needs its two bounds; null tests and None need nothing
        ' after the subject, and every other operator needs one operand.
        If EsEntre(op) Then Return 2
        If EsSinInstrucciones(op) Then Return 0
        Return 1
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function Pattern(op As OperatorType) As String
        ' {0} is the subject expression and {1} and {2} are the operands, except IsInTheList and
        ' IsNotInTheList, where {0} is the list itself and there is no subject. IN-list and
        ' subquery variants share one pattern, and unlisted operators throw
        ' NotImplementedException.
        Select Case op
            Case OperatorType.Distinct : Return "{0} <> {1}"
            Case OperatorType.Equal : Return "{0} = {1}"
            Case OperatorType.GreaterThanOrEqualTo : Return "{0} >= {1}"
            Case OperatorType.GreaterThan : Return "{0} > {1}"
            Case OperatorType.LessThanOrEqualTo : Return "{0} <= {1}"
            Case OperatorType.LessThan : Return "{0} < {1}"
            Case OperatorType.LikePattern : Return "{0} LIKE {1}"
            ' NOT goes before the whole comparison, giving NOT x LIKE y rather than x NOT LIKE y.
            Case OperatorType.NotLikePattern : Return "NOT {0} LIKE {1}"
            Case OperatorType.IsNotNull : Return "{0} IS NOT NULL"
            Case OperatorType.IsNull : Return "{0} IS NULL"
            Case OperatorType.InTheList, OperatorType.InTheSubquery : Return "{0} IN ({1})"
            Case OperatorType.OutOfTheList, OperatorType.OutsideTheSubquery : Return "NOT {0} IN ({1})"
            Case OperatorType.Between : Return "{0} BETWEEN {1} AND {2}"
            Case OperatorType.That : Return "{0} THAT ({1})"
            Case OperatorType.ThatNot : Return "NOT {0} THAT ({1})"
            Case OperatorType.Contains : Return "{0} CONTAINS ({1})"
            Case OperatorType.NotContains : Return "NOT {0} CONTAINS ({1})"
            Case OperatorType.StartsWith : Return "{0} STARTS WITH ({1})"
            Case OperatorType.NotStartsWith : Return "NOT {0} STARTS WITH ({1})"
            Case OperatorType.EndsWith : Return "{0} ENDS WITH ({1})"
            Case OperatorType.NotEndsWith : Return "NOT {0} ENDS WITH ({1})"
            Case OperatorType.IsInTheList : Return "IS IN ({0})"
            Case OperatorType.IsNotInTheList : Return "IS NOT IN ({0})"
            Case OperatorType.None : Return "{0}"
            Case Else : Throw New NotImplementedException
        End Select
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Description(op As OperatorType) As String
        ' Unlike Pattern, an unlisted operator falls back to its enum name instead of throwing,
        ' and IsInTheList and IsNotInTheList reuse the subquery labels.
        Select Case op
            Case OperatorType.Equal : Return Language.Literals.Equal
            Case OperatorType.InTheList : Return Language.Literals.InTheList
            Case OperatorType.Distinct : Return Language.Literals.Distinct
            Case OperatorType.OutOfTheList : Return Language.Literals.OutOfTheList
            Case OperatorType.LessThan : Return Language.Literals.LessThan
            Case OperatorType.GreaterThan : Return Language.Literals.GreaterThan
            Case OperatorType.LessThanOrEqualTo : Return Language.Literals.LessThanOrEqualTo
            Case OperatorType.GreaterThanOrEqualTo : Return Language.Literals.GreaterThanOrEqualTo
            Case OperatorType.Between : Return Language.Literals.Between
            Case OperatorType.Contains : Return Language.Literals.Contains
            Case OperatorType.NotContains : Return Language.Literals.NotContains
            Case OperatorType.StartsWith : Return Language.Literals.StartsWith
            Case OperatorType.NotStartsWith : Return Language.Literals.NotStartsWith
            Case OperatorType.EndsWith : Return Language.Literals.EndsWith
            Case OperatorType.NotEndsWith : Return Language.Literals.NotEndsWith
            Case OperatorType.LikePattern : Return Language.Literals.LikePattern
            Case OperatorType.NotLikePattern : Return Language.Literals.NotLikePattern
            Case OperatorType.IsNull : Return Language.Literals.IsNull
            Case OperatorType.IsNotNull : Return Language.Literals.IsNotNull
            Case OperatorType.That : Return Language.Literals.That
            Case OperatorType.ThatNot : Return Language.Literals.ThatNot
            Case OperatorType.InTheSubquery, OperatorType.IsInTheList : Return Language.Literals.InTheSubquery
            Case OperatorType.OutsideTheSubquery, OperatorType.IsNotInTheList : Return Language.Literals.OutsideTheSubquery
            Case Else : Return op.ToString
        End Select
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ApplyPatternTo(op As OperatorType, ParamArray expresions As String()) As String
        ' The expressions fill the placeholders in order; e.g. Between with age, 18 and 65 gives
        ' age BETWEEN 18 AND 65. If fewer values are passed than the highest placeholder needs,
        ' String.Format throws FormatException, while extra values are ignored.
        Return String.Format(op.Pattern, expresions)
    End Function

End Module
