Imports Sydadex.Sql
Public Module ExtensionesParaTranspilar
    ''' <summary>
    ''' This is used when no dialect is given and no connection supplies one.
    ''' </summary>
    Public Const FallbackDialect As SqlDialect = SqlDialect.TransactSql

#Region "Con DataSource"
    ''' <summary>
    ''' Génera el texto SQL para una consulta, basándose en el servidor al que irá dirigido el código.
    ''' </summary>
    ''' <param name="request">Servidor para el que se genera el texto resultante</param>
    ''' <returns>Texto RenreVo que define una consulta válida</returns>
    ''' <remarks>Las condiciones que no puedan ser traducidas a una expresión apta para el servidor serán reemplazadas por expresiones 
    ''' true, lo que, en caso de ser una condición InnerJoin, suele significar un producto cartesiano.</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stms As IEnumerable(Of IStatement), request As TranspileContext) As IEnumerable(Of String)
        Return request.Transpile(stms)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stms As IEnumerable(Of IStatement), sqlDialect As SqlDialect, engine As EngineContext) As IEnumerable(Of String)
        Return stms.Transpile(New TranspileContext With {.EngineContext = engine, .Connection = engine?.Connection, .FallbackSqlDialect = sqlDialect})
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stm As IStatement, sqlDialect As SqlDialect, engine As EngineContext) As IEnumerable(Of String)
        Return stm.Transpile(New TranspileContext With {.EngineContext = engine, .Connection = engine?.Connection, .FallbackSqlDialect = sqlDialect})
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetSqlDialect(ds As IDataSource) As SqlDialect
        ' A missing data source falls back to TransactSql.
        If ds IsNot Nothing Then
            Return ds.Dialect
        Else
            Return SqlDialect.TransactSql
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stm As IStatement, engine As EngineContext) As IEnumerable(Of String)
        ' The dialect comes from the engine's connection, or TransactSql when there is none.
        Dim sqlD = GetSqlDialect(engine?.Connection)
        Return stm.Transpile(sqlD, engine)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stms As IEnumerable(Of IStatement), engine As EngineContext) As IEnumerable(Of String)
        ' TransactSql is always passed as the fallback here, while Connection is still taken from
        ' the engine.
        Return stms.Transpile(SqlDialect.TransactSql, engine)
    End Function
#End Region

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stm As IQueryStatement) As IEnumerable(Of String)
        Return New TranspileContext().Transpile(stm.Cast(Of IStatement))
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stm As IQueryStatement, engine As EngineContext) As IEnumerable(Of String)
        ' No fallback dialect is set, so the TranspileContext default applies.
        Dim req As New TranspileContext With {.EngineContext = engine, .Connection = engine?.Connection}
        Return req.Transpile(stm.Cast(Of IStatement))
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stm As ISydadexConsulta, engine As EngineContext) As IEnumerable(Of String)
        Dim req As New TranspileContext With {.EngineContext = engine, .Connection = engine?.Connection}
        Return req.Transpile(stm.ToQueryStatement)
    End Function

    ''' <summary>
    ''' Generate a ready-to-execute SQL code from a string containing Sydadex-SQL statements, 
    ''' adapted for the specified server's dialect.
    ''' </summary>
    ''' <param name="renreVo">Source code to transpile</param>
    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(renreVo As String, dialect As SqlDialect, Optional engine As EngineContext = Nothing) As IEnumerable(Of String)
        Dim tContext As New TranspileContext With {.FallbackSqlDialect = dialect, .EngineContext = engine}
        Return renreVo.Transpile(tContext)
    End Function

    ''' <summary>
    ''' Generate a ready-to-execute SQL code from a string containing Sydadex-SQL statements, 
    ''' adapted for the specified server's dialect.
    ''' </summary>
    ''' <param name="renreVo">Source code to transpile</param>
    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(ds As IDataSource, renreVo As String, Optional engine As EngineContext = Nothing) As IEnumerable(Of String)
        Dim tContext As New TranspileContext With {.Connection = ds, .EngineContext = engine}
        Return renreVo.Transpile(tContext)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ReplaceCaseInsensitive(texto As String, original As String, nuevo As String) As String
        'el símbolo: ( requiere el añadido \. "\(" para usarlo en una expresión regular.
        Dim forcedOriginal = original
        ' Only these three characters are escaped, so "Sum(x)" becomes "Sum\(x\)". Any other regex
        ' metacharacter keeps its regex meaning, and "$" in nuevo is read as a substitution.
        For Each c In ".()"
            forcedOriginal = forcedOriginal.Replace(c, $"\{c}")
        Next
        ' Every match is replaced, ignoring case.
        Return Text.RegularExpressions.Regex.Replace(texto, forcedOriginal, nuevo, Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(renreVo As String, req As TranspileContext) As IEnumerable(Of String)
        ' The text is parsed into statements first, then goes through the shared sequence path.
        Return renreVo.ToStatements.Transpile(req)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Transpile(stm As IStatement, req As TranspileContext) As IEnumerable(Of String)
        ' A single statement is wrapped in a one-element sequence so it takes the same path as a
        ' batch.
        Return {stm}.Transpile(req)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function TranspileWithVariables(consulta As ISydadexConsulta, vars As IEnumerable(Of ISqlVariable), Optional dialect As SqlDialect = FallbackDialect) As String
        Dim options As New ParseOptions With {.Variables = vars}
        ' This engine has no connection, so only the variables and the dialect shape the output.
        Dim engine As New EngineContext With {.ParseOptions = options}
        Dim result = (New TranspileContext With {.EngineContext = engine, .FallbackSqlDialect = dialect}).Transpile(consulta.ToQueryStatement)
        ' Single throws unless the query gives exactly one statement.
        Return result.Single
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub SaveVirtualStatement(stm As IStatement, engine As EngineContext)
        Dim req As New TranspileContext With {.EngineContext = engine}
        Global.Sydadex.Sql.ExtensionesDeVirtualStatement.SaveVirtualStatement(stm, req)
    End Sub

End Module
