' Wraps a ResultSet (a filtered table or a subquery) as one table reference in a FROM clause, with
' an optional alias, and renders it as Sydadex script or as SQL for the active dialect. For SQL
' output, TableCode takes the first case that applies: the WITH item name of a union subquery that
' has WITH clauses, the materialized table name, an inline remote subquery built by RemoteQuery
' from the statement's remote joins, or else the result set's code followed by the alias. Alias,
' WHERE, remote and column lookups go through the owning SelectStm, the parent node and the
' catalog. QueryTableList joins several references into one FROM clause.
Imports System.Text
<SerializationPriority(SerializationPriorities.NoDeserialize)>
Friend Class QueryTable
    Inherits ScriptNode
    Implements IConsultaMaterializada


    ''' <summary>
    ''' Stays Nothing when the node is built with the constructor that takes only an alias.
    ''' </summary>
    Friend ReadOnly ResultSet As ResultSet
    Public Sub New(table As ResultSet, aliasName As TableAliasName)
        Me.ResultSet = table
        Me.AliasName = aliasName

    End Sub

    Public Sub New([alias] As TableAliasName)
        MyBase.New()
        Me.AliasName = [alias]
    End Sub

    ''' <summary>
    ''' Cache for WithItem. The flag records that the lookup has run, so a Nothing result is cached
    ''' too and is not computed again.
    ''' </summary>
    Private _WithItem As WithItem = Nothing
    Private _WIthItemCalculated As Boolean
    ''' <summary>
    ''' Gives a WithItem only when the result set is a subquery whose body is a UnionStatement and
    ''' whose generated SentenciaSQL has at least one WITH. The value is computed once with the
    ''' first config passed, and later calls ignore their config.
    ''' </summary>
    Public Function WithItem(config As Config) As WithItem
        If Not _WIthItemCalculated Then
            _WIthItemCalculated = True
            ' If either cast fails, the ?. chain yields Nothing and no WithItem is built.
            Dim ss = Me.ResultSet.TryCast(Of SubqueryResultSet)?.Subquery.TryCast(Of UnionStatement)
            If ss IsNot Nothing Then
                Dim us = TryCast(ss.SentenciaSQL(config), SentenciaSQL)
                If us IsNot Nothing AndAlso us.TodosLosWiths.Count <> 0 Then
                    _WithItem = New WithItem(Me.AliasName.Name, ss)
                End If
            End If
        End If
        Return _WithItem
    End Function
#Region "IConsultaMaterializada"
    Friend Property AliasName As TableAliasName Implements IConsultaMaterializada.AliasName
    ''' <summary>
    ''' Nothing when there is no alias or the alias has no materialization target.
    ''' </summary>
    Public ReadOnly Property MaterializeInto As Materialize
        Get
            Return Me.AliasName?.MaterializeInto
        End Get
    End Property
    Public ReadOnly Property MaterializationName As TableName Implements IConsultaMaterializada.MaterializationName
        Get
            Return MaterializeInto?.TableName
        End Get
    End Property

    ''' <summary>
    ''' A remote table is materialized from its generated remote SELECT, parsed again. A local one
    ''' uses the result set's materializable statement.
    ''' </summary>
    Private Function SentenciaMaterializada(config As Config) As SelectStm Implements IConsultaMaterializada.SentenciaMaterializada
        If Me.IsRemoteTable Then
            Return RemoteQuery(config).ParseSingleSelect(Nothing)
        Else
            Return Me.ResultSet.SentenciaMaterializable
        End If
    End Function

    ''' <summary>
    ''' Join columns are returned only when this table sits directly under a QueryJoin. In every
    ''' other case the result is Nothing, not an empty sequence.
    ''' </summary>
    Private Function UniqueConstraintColumns(config As Config) As IEnumerable(Of String) Implements IConsultaMaterializada.UniqueConstraintColumns
        Dim qj = TryCast(Me.Padre, QueryJoin)

        Return If(qj Is Nothing, Nothing, qj.CamposJoin)
    End Function

    ''' <summary>
    ''' Returns the statement's WHERE only for the first table of a parent FromClause, and only when
    ''' that WHERE exists. Any other table, including one under a join, gets Nothing.
    ''' </summary>
    Public Function WhereAdicional() As PredicateList
        If TypeOf Me.Padre Is FromClause AndAlso
            DirectCast(Me.Padre, FromClause).Tables.FirstOrDefault Is Me AndAlso Me.SelectStm.WhereStm() IsNot Nothing Then Return Me.SelectStm.WhereStm
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' The alias is upper-cased before comparison. With no catalog the result is Nothing, and
    ''' SingleOrDefault throws if two catalog tables match.
    ''' </summary>
    Friend Function Tabla() As ITable
        Dim cvt = Me.TableAlias.ToUpperInvariant
        Return Me.Catalog?.Tables.Where(Function(t) t.TableAlias.EsEquivalente(cvt)).SingleOrDefault
    End Function
    ''' <summary>
    ''' Falls back to the result set's default alias when the alias is missing or empty, for example
    ''' "a" for a subquery.
    ''' </summary>
    Public ReadOnly Property TableAlias As String
        Get
            If Me.AliasName Is Nothing OrElse Me.AliasName.Name.IsNullOrEmpty Then Return Me.ResultSet.DefaultTableAlias
            Return Me.AliasName.Name
        End Get
    End Property
    ''' <summary>
    ''' Only a filtered table supplies a predicate. Subqueries and unfiltered tables give Nothing.
    ''' </summary>
    Private ReadOnly Property WhereClause As IExpression
        Get
            Return Me.ResultSet.TryCast(Of TableFilteredResultSet)?.TableFilter?.Predicate
        End Get
    End Property
    Public ReadOnly Property Materialize As Boolean
        Get
            Return Me.AliasName?.MaterializeInto IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns a bare name only for a plain, unmaterialized table with no filter and no column
    ''' list, and Nothing otherwise. Callers compare it with the alias to decide whether the alias
    ''' can be left out.
    ''' </summary>
    Private Function JustTableName() As String
        If Me.Materialize Or TypeOf Me.ResultSet IsNot TableFilteredResultSet Then Return Nothing
        Dim rs = DirectCast(Me.ResultSet, TableFilteredResultSet)

        If rs.TableFilter IsNot Nothing Then Return Nothing
        If rs?.TableColumns IsNot Nothing Then Return Nothing
        Return rs?.TableIdentifier?.Name
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return TableCode(False, config)
    End Function
    ''' <summary>
    ''' When remote is True, the materialized-name branch is skipped and the result set is rendered
    ''' directly instead of being wrapped in a remote subquery.
    ''' </summary>
    Friend Function TableCode(remote As Boolean, config As Config) As SqlString


        Dim dialect = config.ActualDialect

        ' A dotted alias is rejected in every mode, before any output is built.
        If Me.TableAlias.Contains(".") Then Throw New QueryException($"El alias no puede contener el carácter '.' ({Me.TableAlias}).", Nothing)

        ' In script output the alias is written after a materialization target, or when it differs
        ' from the bare table name: with table Clientes and alias c, " c" is appended, and with
        ' alias Clientes nothing is.
        If Not config.IsSql Then
            Dim sb = New Text.StringBuilder
            sb.Append(Me.ResultSet.Code(config))
            If Me.MaterializeInto IsNot Nothing Then
                sb.Append($" {Me.MaterializeInto.Code(config)} {Me.TableAlias.EncorchetaSiToca}")
            ElseIf Me.AliasName IsNot Nothing Then
                Dim v = Me.JustTableName.EncorchetaSiToca(SqlDialect.SQLServer)
                Dim t = Me.TableAlias.EncorchetaSiToca(SqlDialect.SQLServer)
                If v <> t Then
                    sb.Append($" {Me.TableAlias.EncorchetaSiToca}")
                End If
            ElseIf TypeOf Me.ResultSet IsNot TableFilteredResultSet Then
                sb.Append($" {Me.ResultSet.DefaultTableAlias.EncorchetaSiToca(SqlDialect.SQLServer)}")
            End If
            Return sb.ToString
        ElseIf Me.WithItem(config) IsNot Nothing Then
            Return Me.WithItem(config).Nombre
        ElseIf Me.Materialize AndAlso Not config.OnlySchema AndAlso Not remote Then
            Return $"{Me.MaterializedName} {Me.TableAlias.EncorchetaSiToca(dialect)}"
        Else
            Dim t = Me.TableAlias.EncorchetaSiToca(dialect)
            Dim commit As String
            ' A local table, or any table while its remote query is being built, uses the result
            ' set's code. Otherwise the remote query is inlined as an indented, parenthesized
            ' subquery followed by the alias.
            If remote Or Not Me.IsRemoteTable Then
                commit = Me.ResultSet.Code(config)
                ' The alias is omitted only when it equals the bare table name. Sydadex views
                ' always keep it.
                If Me.JustTableName.EncorchetaSiToca(dialect) <> t Or Me.ResultSet.IsCronoView Then
                    commit = $"{commit.TrimEnd} {t}"
                End If
            Else
                Dim sb = New Text.StringBuilder
                sb.AppendLine("(")
                sb.AppendLine(RemoteQuery(config).Tabulado)
                sb.Append($") {t}")
                commit = sb.ToString
            End If
            Return commit
        End If
    End Function

    ''' <summary>
    ''' Builds the SELECT for a remote table. Its columns are those used by this table and by each
    ''' table joined to it through a remote join whose first table's remote alias equals this alias.
    ''' The join list then provides the FROM.
    ''' </summary>
    Function RemoteQuery(config As Config) As String
        Dim qjs = (From j In Me.SelectStm.RemoteJoins Where j.FromTable1.RemoteAlias = Me.TableAlias).ToList
        Dim qts = (New QueryTable() {Me}).Concat(qjs.Select(Function(j) j.FromTable2)).SkipNulls.ToList

        Dim sb = New Text.StringBuilder
        sb.AppendLine("SELECT")

        Dim collist As New List(Of String)

        For Each qt In qts
            ' Duplicate bare column names are removed within each table, ignoring case. The same
            ' name coming from two different tables is kept twice.
            Dim alreadyTaken As New HashSet(Of String)
            For Each c In qt.UsedColumns
                If Not alreadyTaken.Contains(c.OnlyColumnName.ToUpperInvariant) Then
                    alreadyTaken.Add(c.OnlyColumnName.ToUpperInvariant)
                    Dim colExpr = c.SqlCode(True, config) & " " & c.RemoteAlias.EncorchetaSiToca(config)
                    collist.Add(colExpr)
                End If
            Next
        Next
        ' A constant column keeps the SELECT valid when no column of these tables is referenced.
        If collist.Count = 0 Then collist.Add("1 a")
        sb.AppendLine(collist.JoinCommaLines.Tabulado)
        Dim joinList As New QueryJoinList(Me, qjs)

        sb.AppendLine(joinList.Code(config))

        Return sb.ToString
    End Function

    Public ReadOnly Property IsRemoteTable As Boolean
        Get
            ' True when the table is on either side of any remote join of its statement. A missing
            ' statement counts as having no joins.
            Return (Me.SelectStm?.RemoteJoins).EmptyIfNull.Any(Function(j) j.FromTable1 Is Me Or j.FromTable2 Is Me)
        End Get
    End Property
    ''' <summary>
    ''' A table on the second side of a remote join takes the remote alias of that join's first
    ''' table, so the joined group shares one alias. Other remote tables use their own alias.
    ''' </summary>
    Public ReadOnly Property RemoteAlias As String
        Get
            If Not Me.IsRemoteTable Then Return Nothing

            For Each j In Me.SelectStm.RemoteJoins
                If j.FromTable2 Is Me Then Return j.FromTable1.RemoteAlias
            Next j
            Return Me.TableAlias
        End Get
    End Property


    Public ReadOnly Property UsedColumns As IEnumerable(Of ColumnName)
        Get
            ' Keeps only columns whose table qualifier is equivalent to this table's alias.
            Return Me.SelectStm.ReferencedColumns.Where(Function(c) c.OnlyTableName.EsEquivalente(TableAlias))
        End Get
    End Property


    Public ReadOnly Property Subquery As ISydadexConsulta
        Get
            If TypeOf Me.ResultSet Is SubqueryResultSet Then Return Me.ResultSet.Cast(Of SubqueryResultSet).Subquery.TryCast(Of ISydadexConsulta) Else Return Nothing
        End Get
    End Property
    Public ReadOnly Property TableName As String
        Get
            Return Me.ResultSet.TryCast(Of TableFilteredResultSet)?.TableIdentifier.FullName
        End Get
    End Property
    Private _Table As ITable
    ''' <summary>
    ''' Built once and cached, so later changes to alias or materialization do not reach the
    ''' returned table.
    ''' </summary>
    Public Function ToTable() As ITable
        If _Table Is Nothing Then
            _Table = New Table With {.TableAlias = Me.TableAlias, .TableName = Me.TableName, .Materialize = Me.Materialize, .WhereClause = Me.WhereClause, .Subquery = Me.Subquery}
        End If
        Return _Table
    End Function

    ''' <summary>
    ''' Builds one UNION ALL branch aligned to allColumns. With allColumns {Id, Name} and
    ''' ColumnNames {id}, it gives Id and NULL AS Name, followed by two marker columns holding the
    ''' serialized table code and the position. If either list is empty or missing, it falls back to
    ''' SELECT *.
    ''' </summary>
    Public Function SelectColumns(allColumns As IEnumerable(Of String), position As Integer, config As Config) As String


        If Me.ColumnNames.IsNullOrEmpty Or allColumns.IsNullOrEmpty Then Return SelectAll(config)
        Dim sb = New Text.StringBuilder
        sb.AppendLine("SELECT")
        Dim cols = allColumns.Select(Function(c) New With {c, .aliasName = c.EncorchetaSiToca}).Select(Function(a) If(Me.ColumnNames.ContainsInsensitive(a.c), a.aliasName, $"NULL AS {a.aliasName}")).ToList
        cols.Add($"{Me.Code(config).ToString.SydadexSerialize} AS [UnionAll$Source]")
        cols.Add($"{position.ToString} AS [UnionAll$Position]")
        sb.AppendLine(cols.JoinCommaLines.Tabulado)
        sb.AppendLine($"FROM {Me.Code(config)}")
        Return sb.ToString
    End Function

    Public Function SelectAll(config As Config) As String
        Dim sb = New Text.StringBuilder
        sb.AppendLine("SELECT *")
        sb.AppendLine($"FROM {Me.Code(config)}")
        Return sb.ToString
    End Function

    Public Property ColumnNames As IEnumerable(Of String)

    ''' <summary>
    ''' Fills ColumnNames by parsing SELECT * over this table and asking the parsed query for its
    ''' columns. Any exception is swallowed and leaves ColumnNames as it was, Nothing if never set,
    ''' and SelectColumns then falls back to SELECT *.
    ''' </summary>
    Public Sub TryGetColumnNames(config As Config)
        Try
            Dim cc = Me.SelectAll(config).ToSydadexConsulta
            Me.ColumnNames = cc.TryGetColumnNames(config)
        Catch ex As Exception
        End Try
    End Sub

End Class
''' <summary>
''' A FROM clause made of comma-separated table references.
''' </summary>
Friend Class QueryTableList
    Inherits ScriptNodeList(Of QueryTable)
    Implements IClausulaFrom
    Public Sub New(tabla As QueryTable)
        MyBase.New(tabla)
    End Sub

    Public Overloads Function Tablas() As IEnumerable(Of QueryTable)
        Return Me.Items
    End Function

    Public Shadows Function Code(config As Config) As SqlString Implements IClausulaFrom.Code

        Dim tbc = (From t In Me.Items Select t.Code(config)).ToList

        ' Two one-line tables a and b give "FROM a,b". If any table spans several lines, each
        ' table goes on its own indented line and the lines are separated by commas.
        If tbc.TrueForAll(Function(t) t.Lineas.Count = 1) Then
            Return $"FROM {String.Join(",", tbc)}" & vbCrLf
        Else
            Dim sb As New Text.StringBuilder
            sb.AppendLine("FROM")
            sb.AppendLine(String.Join("," & vbCrLf, tbc.Select(Function(s) s.Tabulado)))

            Return sb.ToString
        End If
    End Function

End Class
