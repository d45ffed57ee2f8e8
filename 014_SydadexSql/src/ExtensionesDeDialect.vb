''' <summary>
''' Answers capability questions for a SqlDialect, each function returning a Boolean from a fixed
''' dialect check. AllowLimit inverts AllowTop and AllowTopPercent inverts AllowLimit, so editing
''' AllowTop's Postgres test changes all three.
''' </summary>
Public Module ExtensionesDeDialect

    Public Function EncorchetaConCorchetes(dialect As SqlDialect) As Boolean
        ' True only for SQLServer and Access; MySql is covered separately by EncorchetaComoMySql.
        Return (New SqlDialect() {SqlDialect.SQLServer, SqlDialect.Access}).Contains(dialect)
    End Function

    Public Function EncorchetaComoMySql(dialect As SqlDialect) As Boolean
        Return (dialect = SqlDialect.MySql)
    End Function

    Public Function AllowWith(dialect As SqlDialect) As Boolean
        ' Every dialect outside these three returns True, including enum members added later.
        Return Not (New SqlDialect() {SqlDialect.Access, SqlDialect.MySql, SqlDialect.Ansi92}).Contains(dialect)
    End Function

    Public Function JoinsTipoAccess(dialect As SqlDialect) As Boolean
        Return (dialect = SqlDialect.Access)
    End Function

    Public Function AllowTop(dialect As SqlDialect) As Boolean
        If dialect = SqlDialect.Postgres Then Return False
        Return True
    End Function

    Public Function AllowYear(dialect As SqlDialect) As Boolean
        If dialect = SqlDialect.Postgres Then Return False
        Return True
    End Function

    Public Function AllowCurrentDate(dialect As SqlDialect) As Boolean
        If dialect = SqlDialect.SQLite Then Return False
        Return True
    End Function

    Public Function AllowDateAddition(dialect As SqlDialect) As Boolean
        If dialect = SqlDialect.SQLite Then Return False
        Return True
    End Function

    Public Function AllowTrueFalse(dialect As SqlDialect) As Boolean
        Return dialect = SqlDialect.Postgres
    End Function

    Public Function AllowLimit(dialect As SqlDialect) As Boolean
        ' True only for Postgres, because AllowTop is False only there.
        Return Not AllowTop(dialect)
    End Function

    Public Function AllowTopPercent(dialect As SqlDialect) As Boolean
        ' The double negation makes this equal AllowTop; for example, Postgres yields False.
        Return Not AllowLimit(dialect)
    End Function

    Public Function InformationSchemaViewsAvailable(dialect As SqlDialect) As Boolean

        If dialect = SqlDialect.Access Then Return False
        Return True

    End Function

    Public Function SydadexForeignKeyViewAvailable(dialect As SqlDialect) As Boolean

        ' Mirrors the information-schema check, so only Access returns False.
        Return InformationSchemaViewsAvailable(dialect)

    End Function

End Module
