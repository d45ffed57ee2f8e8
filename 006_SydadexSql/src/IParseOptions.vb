' Groups four read-write settings: a SQL dialect, a cross-join flag, a sequence of variables, and
' expression lists keyed by string.
Imports System.Collections.Generic
Imports Sydadex.Sql.Expressions
Imports Sydadex.Sql.Models
Imports Sydadex.Sql.Types
Imports Sydadex.Sql.Visitors

Public Interface IParseOptions
    Property SqlDialect As SqlDialect
    Property AllowCrossJoins As Boolean
    Property Variables As IEnumerable(Of ISqlVariable)
    ''' <summary>
    ''' Each string key maps to its own list of expressions.
    ''' </summary>
    Property DeepPredicates As StringDictionary(Of List(Of IExpression))
End Interface
