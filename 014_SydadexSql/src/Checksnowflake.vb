''' <summary>
''' CHECK SNOWFLAKE JOIN 'primaryKey'
''' </summary>
Class Checksnowflake
    Inherits ScriptNode

    Sub New(opt As ChecksnowflakeOptions)
        Me.Options = opt
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' Schema-only output omits the check entirely.
        If config.OnlySchema Then Return Nothing
        If Me.Options Is Nothing Then Return "CHECK SNOWFLAKE"
        Return $"CHECK SNOWFLAKE {Options.Code(config)}"
    End Function
    Private ReadOnly Options As ChecksnowflakeOptions

    ''' <summary>
    '''  Devuelve el error si: 
    ''' * La tabla principal de la consulta tiene joins frágiles que pueden hacer un efecto producto o quitar registros
    ''' * joins 1:n que hace que se dupliquen los registros
    ''' * inner joins que filtren eliminando registros de la tabla principal de la consulta
    ''' </summary>
    Function GetSentences(query As QueryJoinList, config As Config) As String
        Select Case True
            Case Else
                Dim fromtable = query.FromTable
                Dim d = config.ActualDialect()
                Dim sql As New Text.StringBuilder()
                sql.AppendLine("IF EXISTS (")
                sql.AppendLine($"SELECT count(*)".Tabulado)
                sql.AppendLine($"FROM {fromtable.Code(config).EnUnaLinea}".Tabulado)
                ' Remote joins are excluded from the counted query and from the non-null
                ' conditions below.
                query.Items.Where(Function(j) Not j.IsRemote).ToList.ForEach(Sub(j) sql.AppendLine(j.CheckCode(config).Tabulado))

                'Seleccionaremos en el conjunto de condiciones OnWhere a los joins internos y por cada uno de ellos el primer campo propio que afecte a la integridad de datos (table.column) y que no vaya a generar registros nulos.
                'Tomamos los Join internos y aquellos que tengan OnClause con un campo primitivo o con una condición de estos
                Dim listado = query.Items.Where(Function(j) Not j.IsRemote And j.JoinType = JoinType.InnerJoin).Select(Function(j) New With {j, .primerCampoPropio = j.OnClause?.FirstTableColumn}) _
                                         .Where(Function(a) a.primerCampoPropio IsNot Nothing) _
                                         .Select(Function(a) $"{a.primerCampoPropio.FullName} IS NOT NULL").JoinAND
                ' With no qualifying inner joins every joined row is counted. Otherwise a row
                ' counts only when all listed inner-join columns are non-null.
                Dim existeCondicionOut As String = If(listado.IsNullOrEmpty, "*", $"CASE WHEN {listado} THEN 1 END")
                Dim countComparar As String = $"count({existeCondicionOut})"
                Dim countPrincipal As String = $"(SELECT count(*) FROM {fromtable.Code(config).EnUnaLinea})"
                If Options Is Nothing Then
                    ' Without options, any difference between the joined count and the main-table
                    ' count fails.
                    sql.AppendLine($"HAVING {countComparar} <> {countPrincipal}".Tabulado)
                Else
                    ' A positive difference means lost rows and a negative one means duplicates,
                    ' so duplicates always fail. For example, with main 100 and limit 5, joined 97
                    ' passes and joined 102 fails.
                    sql.AppendLine($"HAVING {countPrincipal}-{countComparar} NOT BETWEEN 0 AND {Options.MaxLimit(config)}".Tabulado)
                End If
                Dim mens = $"'Las relaciones de esta consulta pierden o duplican registros de {fromtable.TableAlias}.'"
                ' Without GROUP BY the count query returns one row, which HAVING keeps only on a
                ' mismatch. EXISTS is then true and the throw runs.
                sql.AppendLine( _
                    ") " & ThrowStatement.GenericThrow(mens, d))
                Return sql.ToString

        End Select
    End Function

End Class
