Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeCronoConsulta

    ''' <summary>The columns of the query statement as CREATE TABLE columns (its query's CreateColumns).</summary>
    <Extension> Public Function CreateColumns(query As IQueryStatement) As IEnumerable(Of IColumn)
        Dim consulta = TryCast(query, ICronoConsulta)
        If consulta Is Nothing Then Return New IColumn() {}
        Return consulta.CreateColumns
    End Function

    ''' <summary>The HAVING predicates of the query (of its SELECT), or Nothing.</summary>
    <Extension> Public Function Having(query As ICronoConsulta) As IExpression
        Dim sel = If(TryCast(query, SelectStm), TryCast(query, UnionStatement)?.SelectStatement())
        Return sel?.Having?.PredicateList
    End Function

    ''' <summary>The statement, described (named) as given: what the engine shows while it runs.</summary>
    <Extension> Public Function Describe(query As IQueryStatement, description As String) As IQueryStatement
        If query IsNot Nothing Then query.Description = description
        Return query
    End Function

    ''' <summary>The query as the statement the engine runs: itself when it is one, else its RenreVo read back as a statement.</summary>
    <Extension> Public Function ToStatement(query As ICronoConsulta) As IQueryStatement
        If query Is Nothing Then Return Nothing
        Return If(TryCast(query, IQueryStatement), TryCast(query.RenreVo.ToStatements.FirstOrDefault, IQueryStatement))
    End Function

    ''' <summary>The query statement itself (callers that hold a statement or a text call the same name).</summary>
    <Extension> Public Function ToQueryStatement(query As IQueryStatement) As IQueryStatement
        Return query
    End Function

End Module
