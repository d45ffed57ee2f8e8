''' <summary>
''' Checksnowflake renders a CHECK SNOWFLAKE clause, optionally followed by its options.
''' GetSentences builds an IF EXISTS guard that throws when the query's joins lose or duplicate rows
''' of its FROM table. The guard counts the joined rows and compares that count with a plain count
''' of the table. With no options any difference fails; with options, ChecksnowflakeOptions.MaxLimit
''' sets how many rows may be lost.
''' </summary>
Friend Class Checksnowflake
  Inherits ScriptNode

  Private ReadOnly Options As ChecksnowflakeOptions

  Public Sub New(opt As ChecksnowflakeOptions)
    MyBase.New()
    Me.Options = opt
  End Sub

  Friend Overrides Function Code(config As Config) As SqlString
    If Me.Options Is Nothing Then
      Return "CHECK SNOWFLAKE"
    Else
      Return $"CHECK SNOWFLAKE {Me.Options.Code(config)}"
    End If
  End Function

  Public Function GetSentences(query As QueryJoinList, config As Config) As String
    Dim c As New System.Text.StringBuilder

    Dim table = query.FromTable
    Dim dialect = config.ActualDialect

    c.AppendLine("IF EXISTS (")
    c.AppendLine("SELECT count(*)".Tabulado)
    c.AppendLine($"FROM {table.Code(config).EnUnaLinea}".Tabulado)

    ' Remote joins are left out of the check, so they neither filter nor multiply rows here.
    query.Items.Where(Function(j) Not j.IsRemote).ToList.ForEach(Sub(j) c.AppendLine(j.CheckCode(config).Tabulado))

    ' Each non-remote inner join with a PrimerCampoPropio adds a "field IS NOT NULL" term, and
    ' JoinAND combines the terms.
    Dim uniqueFieldNames =
      query.Items.Where(Function(j) Not j.IsRemote And j.JoinType = Global.Sydadex.Sql.JoinType.InnerJoin) _
           .Select(Function(j) New With {j, .primerCampoPropio = j.PrimerCampoPropio}) _
           .Where(Function(a) a.primerCampoPropio IsNot Nothing) _
           .Select(Function(a) $"{a.primerCampoPropio.FullName} IS NOT NULL").JoinAND

    ' Without such terms every joined row counts. With them, count ignores rows whose CASE is
    ' NULL, meaning rows where some join field is missing.
    Dim caseCondition As String =
      If(uniqueFieldNames.IsNullOrEmpty,
         "*",
         $"CASE WHEN {uniqueFieldNames} THEN 1 END")


    Dim countField As String = $"count({caseCondition})"
    Dim maxField = $"(SELECT count(*) FROM {table.Code(config).EnUnaLinea})"
    If Me.Options Is Nothing Then
      c.AppendLine(String.Format("HAVING {0} <> {1}", countField, maxField).Tabulado)
    Else
      ' The check passes when table rows minus counted rows falls between 0 and the limit. For
      ' example, with limit 5 and a 100-row table, 97 counted rows pass, while 103 (a difference
      ' of -3) or 94 (a difference of 6) throw.
      c.AppendLine(String.Format("HAVING {0}-{1} NOT BETWEEN 0 AND {2}", maxField, countField, Me.Options.MaxLimit(config)).Tabulado)
    End If
    Dim message = $"'Las relaciones de esta consulta pierden o duplican registros de {table.TableAlias}.'"
    ' The ")" closes the EXISTS subquery, and the dialect-specific throw follows it.
    c.AppendLine(") " & ThrowStatement.GenericThrow(message, dialect))
    Return c.ToString
  End Function

End Class
