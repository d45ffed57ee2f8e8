Imports Sydadex.Sql

Partial Public Module ExtensionesDeTiposOperador

    ''' <summary>
    ''' Operators whose operand is a subquery.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function EsSubConsulta(op As OperatorType) As Boolean
        Return op = OperatorType.InTheSubquery Or op = OperatorType.OutsideTheSubquery
    End Function

    ''' <summary>
    ''' Operators whose operand is a list of any length.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function EsLista(op As OperatorType) As Boolean
        Return op = OperatorType.InTheList Or op = OperatorType.OutOfTheList Or op = OperatorType.IsInTheList Or op = OperatorType.IsNotInTheList
    End Function

End Module
