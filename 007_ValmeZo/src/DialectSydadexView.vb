' Chooses per-dialect SQL text for a view and derives its output columns from it. RenreVo asks
' GetRenreVo for the request's dialect and, when that yields Nothing, falls back to EmptyRenreVo,
' which builds a query from ColumnNames; ColumnNames in turn parses the first dialect's SQL that
' exists. A subclass must therefore supply SQL for at least one supported dialect, or the fallback
' path throws.
Imports Sydadex.Sql
Imports System.Text
''' <summary>
''' Base for views whose SQL differs per database. Each dialect property falls back to
''' DefaultRenreVo, so a subclass can override only the dialects it supports.
''' </summary>
Public MustInherit Class DialectSydadexView
    Implements ISydadexView

    Public Overridable Function RenreVo(request As TranspileContext) As String Implements ISydadexView.RenreVo
        Dim engineContext = request.EngineContext
        ' The fallback runs only when neither the dialect property nor DefaultRenreVo gives SQL.
        Return If(GetRenreVo(request.SqlDialect), EmptyRenreVo)

    End Function

    ''' <summary>
    ''' Dialects not listed here use DefaultRenreVo.
    ''' </summary>
    Function GetRenreVo(sqlDialect As SqlDialect) As String
        Select Case sqlDialect
            Case SqlDialect.SqlServer
                Return SqlServerRenreVo
            Case SqlDialect.Fabric
                Return FabricRenreVo
            Case SqlDialect.Postgres
                Return PostgresRenreVo
            Case SqlDialect.Redshift
                Return RedshiftRenreVo
            Case SqlDialect.Databricks
                Return DatabricksRenreVo
            Case SqlDialect.Snowflake
                Return SnowflakeRenreVo
            Case SqlDialect.DuckDb
                Return DuckDbRenreVo
            Case SqlDialect.BigQuery
                Return BigQueryRenreVo
            Case Else
                Return DefaultRenreVo
        End Select
    End Function

    Public Overridable ReadOnly Property DefaultRenreVo As String
        Get
            ' Nothing here means every dialect property also yields Nothing until a subclass
            ' overrides one.
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property SqlServerRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property FabricRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property PostgresRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property RedshiftRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property DatabricksRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property DuckDbRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property SnowflakeRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    Public Overridable ReadOnly Property BigQueryRenreVo As String
        Get
            Return DefaultRenreVo
        End Get
    End Property

    ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ISydadexView.ColumnNames
        Get
            ' Dialects are tried in the order of Dialect.SupportedDialects and only the first one
            ' with SQL is parsed, so the column aliases of other dialects are never compared with
            ' it.
            For Each supportedDialect In Dialect.SupportedDialects
                Dim sql = GetRenreVo(supportedDialect)
                If sql IsNot Nothing Then
                    ' Column names are the aliases of the parsed statement's select columns.
                    Return sql.ToQueryStatement(Nothing).Cast(Of IQueryStatement)().Columns.Select(Function(c) c.Alias)
                End If

            Next

            ' Reached when no dialect has SQL. EmptyRenreVo reads this property, so it throws
            ' too.
            Throw New NotImplementedException

        End Get

    End Property

    Public ReadOnly Property EmptyRenreVo As String
        Get
            ' Builds a statement whose select list has one column per name in ColumnNames, each
            ' cast from NULL to STRING, so consumers see the same column names; for columns a and
            ' b the list holds one cast per line, joined by commas and passed through Tabulado,
            ' ending in a semicolon.
            Dim sb As New StringBuilder
            sb.AppendLine("SELECT WHERE 1=0")
            sb.AppendLine("SELECT")

            Dim columns As New List(Of String)

            For Each columnName As String In ColumnNames
                Const typeStr As String = "CAST(NULL AS STRING)"
                columns.Add($"{typeStr} {columnName}".TrimAllWhitespace)

            Next

            sb.Append(columns.JoinCommaLines.Tabulado)
            sb.Append(";")

            Return sb.ToString
        End Get

    End Property

End Class
