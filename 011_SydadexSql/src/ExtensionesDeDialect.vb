''' <summary>
''' Maps each SqlDialect value to the SQL-generation features it supports: identifier quoting style,
''' WITH clauses, TOP versus LIMIT, Access-style joins, and whether the schema views exist. Several
''' flags are derived from others rather than decided on their own. AllowLimit negates AllowTop, and
''' AllowTopPercent negates AllowLimit, so AllowTopPercent always equals AllowTop.
''' SydadexForeignKeyViewAvailable follows InformationSchemaViewsAvailable.
''' </summary>
Public Module ExtensionesDeDialect
    <System.Runtime.CompilerServices.Extension()>
    Public Function EncorchetaConCorchetes(ByVal dialect As SqlDialect) As Boolean
        ' Only SQL Server and Access quote identifiers with square brackets.
        Return {SqlDialect.SQLServer, SqlDialect.Access}.Contains(dialect)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function EncorchetaComoMySql(ByVal dialect As SqlDialect) As Boolean
        Return dialect = SqlDialect.MySql
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AllowWith(ByVal dialect As SqlDialect) As Boolean
        ' This is an exclusion list, so any dialect not named here, including one added later, is
        ' treated as supporting WITH.
        Return {SqlDialect.Access, SqlDialect.MySql, SqlDialect.Ansi92}.Contains(dialect) = False
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function JoinsTipoAccess(ByVal dialect As SqlDialect) As Boolean
        Return dialect = SqlDialect.Access
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AllowTop(ByVal dialect As SqlDialect) As Boolean
        ' Postgres is the only dialect without TOP; every other value, including new ones, falls
        ' to True.
        Select Case dialect
            Case SqlDialect.Postgres
                Return False
            Case Else
                Return True
        End Select
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function AllowLimit(ByVal dialect As SqlDialect) As Boolean
        ' Exactly one of TOP and LIMIT holds for any dialect, so LIMIT is true only for Postgres.
        Return Not AllowTop(dialect)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AllowTopPercent(ByVal dialect As SqlDialect) As Boolean
        ' This is a double negation, so the result equals AllowTop: false only for Postgres.
        Return Not AllowLimit(dialect)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function InformationSchemaViewsAvailable(ByVal dialect As SqlDialect) As Boolean
        ' Access is the only dialect reported as lacking the schema views.
        Select Case dialect
            Case SqlDialect.Access
                Return False
            Case Else
                Return True
        End Select
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function SydadexForeignKeyViewAvailable(ByVal dialect As SqlDialect) As Boolean
        ' Shares the Access-only False of the schema-view check.
        Return InformationSchemaViewsAvailable(dialect)
    End Function

    ''' <summary>
    ''' The keyword a dialect writes before a business-key column to make it unique. None of the
    ''' dialects of SqlDialect has one (the BK mark is kept only in RenreVo, as "#"), so the
    ''' column is written by name alone.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function UniqueBkKeywordInName(ByVal dialect As SqlDialect) As String
        Return String.Empty
    End Function

End Module
