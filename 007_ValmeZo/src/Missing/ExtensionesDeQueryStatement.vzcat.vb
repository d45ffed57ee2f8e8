Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports Sydadex.Sql

Public Module ExtensionesDeQueryStatementTop

    ''' <summary>
    ''' The query limited to its first rows (TOP rows after SELECT [DISTINCT]), read back from its
    ''' RenreVo; the query itself when it has a TOP already, does not start with SELECT, or can't
    ''' be read back.
    ''' </summary>
    <Extension> Public Function TrySelectTop(query As IQueryStatement, rows As Integer) As IQueryStatement
        If TryCast(query, ISydadexConsulta)?.IsTop Then Return query
        Dim text = query.RenreVo
        Dim m = Regex.Match(text.EmptyIfNull, "^\s*SELECT(\s+DISTINCT)?\s+", RegexOptions.IgnoreCase)
        If Not m.Success Then Return query
        Try
            Return If(TryCast(text.Insert(m.Length, $"TOP {rows} ").ToInstruction, IQueryStatement), query)
        Catch ex As Exception
            Return query
        End Try
    End Function

End Module
