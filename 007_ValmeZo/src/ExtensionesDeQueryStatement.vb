' Produces statistics for a query statement, either by running it through StatisticsSydadexView or
' as SQL text that wraps the statement in that view. Both paths first reject any statement that is
' not an IQueryStatement.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports System.Text.Json.Nodes

Partial Public Module ExtensionesDeQueryStatement

    ''' <summary>
    ''' Wraps the statement in a StatisticsSydadexView and runs the resulting RenreVo against the
    ''' same engine.
    ''' </summary>
    <Extension> Public Function Statistics(query As IStatement, engine As EngineContext) As DataTable
        VerifyIsQueryStatement(query)
        Dim view = New StatisticsSydadexView
        view.Query = CType(query, IQueryStatement)
        Dim context = New TranspileContext With {.EngineContext = engine}
        Return view.RenreVo(context).ExecuteQuery(engine)
    End Function

    <Extension> Public Sub VerifyIsQueryStatement(query As IStatement)
        If Not TypeOf query Is IQueryStatement Then Throw New NotExpectedException
    End Sub

    <Extension> Public Function SelectStatisticsSql(query As IStatement) As String
        VerifyIsQueryStatement(query)
        Dim sb = New Text.StringBuilder
        Dim name = GetType(StatisticsSydadexView).GetAttribute(Of NameAttribute)().Name
        ' The text starts with the view's NameAttribute name as a select-all call, followed by
        ' "Query = (" and the statement's RenreVo, each indented one further level, then the
        ' closing parentheses.
        sb.Append($"{name.ToIdentifier.SelectAllSql(Nothing)}(")
        sb.AppendLine
        sb.AppendLine(Tabulado($"{NameOf(StatisticsSydadexView.Query)} = ("))
        sb.AppendLine(Tabulado(query.RenreVo.Tabulado))
        sb.AppendLine(Tabulado(")"))
        sb.AppendLine(")")
        Return sb.ToString
    End Function

End Module
