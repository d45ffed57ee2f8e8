Imports Sydadex.Sql
Imports Npgsql

''' <summary>
''' The SQL the writers give off SQL Server: names that need quoting are quoted the way of the
''' dialect, and a statement the writer builds in RenreVo to transpile again is read back. Run on
''' BACKEND_PG.
''' </summary>
Public Class SqlWriterTests

    ''' <summary>Runs the statements on BACKEND_PG and gives the first column of every row.</summary>
    Private Shared Function PgRows(ParamArray statements As String()) As List(Of String)
        Dim rows As New List(Of String)
        Using connection As New NpgsqlConnection(Environment.GetEnvironmentVariable("BACKEND_PG"))
            connection.Open()
            For Each statement In statements
                Using command As New NpgsqlCommand(statement, connection), reader = command.ExecuteReader()
                    While reader.Read()
                        rows.Add(reader.GetValue(0).ToString)
                    End While
                End Using
            Next
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub Combine_QuotesItsNamesForTheDialect()
        ' Three named queries joined on their key (the third one coalesces the key of the two before it).
        Dim byKey = "combine by [key n] [first q] as (select 1 [key n], 'x' [my s]), [second q] as (select 1 [key n], 'y' t), [third q] as (select 2 [key n], 'z' u)"
        Dim sql = byKey.TranspileSingle(New ParseOptions With {.SqlDialect = SqlDialect.Postgres})
        Assert.DoesNotContain("[", sql)
        Assert.Equal({"1|x|y", "2|z"}, PgRows($"select concat_ws('|', ""key n"", ""my s"", t, u) from ({sql}) c order by 1"))

        Dim unionAll = "combine with union all [a q] as (select 1 [my n]), [b q] as (select 2 [my n])"
        Dim sqlUnion = unionAll.TranspileSingle(New ParseOptions With {.SqlDialect = SqlDialect.Postgres})
        Assert.Equal({"1", "2"}, PgRows($"select ""my n"" from ({sqlUnion}) c order by 1"))
        ' SQL Server keeps its brackets.
        Assert.Contains("[first q].[key n]", byKey.TranspileSingle)
    End Sub

    <Fact>
    Public Sub FilteredTable_IsReadBackInRenreVoBeforeItIsWrittenForTheDialect()
        Dim table = $"sw t{Guid.NewGuid:N}"
        PgRows($"create table ""{table}"" (n int)", $"insert into ""{table}"" values (1), (2), (3)")
        Try
            ' A table with a filter (as DatabaseUsersCronoView writes its users) is a select over it.
            Dim sql = $"select n from [{table}] filter (n > 1) t".TranspileSingle(New ParseOptions With {.SqlDialect = SqlDialect.Postgres})
            Assert.Equal({"2", "3"}, PgRows(sql & " order by 1"))
        Finally
            PgRows($"drop table ""{table}""")
        End Try
    End Sub

End Class
