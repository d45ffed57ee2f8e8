Imports Sydadex.Sql

' Member of TableInfo the ETL engine's DropMultipleTablesAction calls, beside ForeignKeyInfo/IndexInfo/RoutineInfo.DropSql.
Partial Public Class TableInfo

    Public Function DropSql() As String
        Return Identifier.DropTableSql
    End Function

End Class
