' Extension methods on joins that render a join's clause text, test the join against a data
' source, classify its key columns and build foreign-key DDL. Check runs a probe query from
' SqlCheck, which takes the ON or USING tail of JoinInfo's text and places it after TableWithAlias
' for each table. The key checks compare the join's using-column lists with each table's primary
' key columns or single-column indexes.
Imports Sydadex.Sql

Public Module ExtensionesDeJoin

    <System.Runtime.CompilerServices.Extension>
    Public Function Check(join As IJoin, ds As IDataSource) As JoinVerification
        If ds IsNot Nothing Then
            ' The start time is taken before building the SQL, so the reported seconds cover
            ' building and running the query, on success or failure.
            Dim inicio As Date = Date.Now
            Dim sqlCode As String = SqlCheck(join)
            Try
                Dim st As IStatement = sqlCode.ToStatement
                st.Description = Language.Literals.CheckJoin
                ' An exception from ToStatement or from execution becomes a Danger result carrying
                ' its message; success gives Info with an empty message.
                ds.ExecuteNonQuery(st, Nothing)
                Return New JoinVerification(String.Empty, MessageStyle.Info, Date.Now.Subtract(inicio).TotalSeconds)
            Catch ex As Exception
                Return New JoinVerification(ex.Message, MessageStyle.Danger, Date.Now.Subtract(inicio).TotalSeconds)
            End Try
        Else
            Return New JoinVerification(Language.Literals.ConnectionNotSpecified, MessageStyle.Warning, Nothing)
        End If
    End Function

    ''' <summary>
    ''' One row at most of the two tables joined as the join says: running it shows whether the
    ''' data source accepts the join.
    ''' </summary>
    Private Function SqlCheck(join As IJoin) As String
        ' Built exactly as in JoinInfo, so the prefix length computed below matches JoinInfo's
        ' text.
        Dim keyword = SepararPorMayuscula(join.JoinType.ToString).ToUpper
        ' JoinInfo names the two aliases; here each alias stands after its table or subquery.
        Dim condition = join.JoinInfo.Substring($"{join.TableAlias1} {keyword} {join.TableAlias2}".Length)
        Return $"SELECT TOP 1 1 FROM {TableWithAlias(join.Table1)} {keyword} {TableWithAlias(join.Table2)}{condition}"
    End Function

    Private Function TableWithAlias(table As ITable) As String
        ' A subquery is parenthesised so the alias names the whole derived table.
        Dim source = If(table.IsSubquery, $"({table.Subquery.RenreVo})", table.TableName)
        Return $"{source} AS {table.TableAlias}"
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function JoinInfo(join As IJoin) As String
        Dim sb As New System.Text.StringBuilder
        sb.Append(join.TableAlias1)
        sb.Append($" {SepararPorMayuscula(join.JoinType.ToString).ToUpper} ")
        sb.Append(join.TableAlias2)
        If join.Predicate IsNot Nothing Then
            sb.Append($" ON {join.Predicate.RenreVo}")
        Else
            ' Columns are paired by position, using the count of table 1's list.
            sb.Append(" USING (")
            For i As Integer = 0 To join.UsingColumnsTable1.Count - 1
                Dim t1c As String = join.UsingColumnsTable1.ElementAt(i)
                Dim t2c As String = join.UsingColumnsTable2.ElementAt(i)
                If i > 0 Then sb.Append(", ")
                ' A matching pair is written once; otherwise both names are written, as "id
                ' cust_id".
                If t1c.EsEquivalente(t2c) Then
                    sb.Append(t1c)
                Else
                    sb.Append($"{t1c} {t2c}")
                End If
            Next
            sb.Append(")")
        End If
        Return sb.ToString
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Table2FieldsArePk(join As IJoin) As Boolean
        Dim pk As IEnumerable(Of String) = Sydadex.Sql.ExtensionesDeEnumerable.EmptyIfNull(join.Table2?.PkColumns)
        Dim foreignColumns As IEnumerable(Of String) = join.UsingColumnsTable2.EmptyIfNull
        ' Needs a non-empty key with the same count, every key column present: key {a,b} with
        ' using {b,a} is True, with using {a} is False. A missing table gives an empty key and
        ' False.
        Return pk.Count > 0 AndAlso pk.Count = foreignColumns.Count AndAlso pk.All(Function(field) foreignColumns.Contains(field))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Table1FieldsArePk(join As IJoin) As Boolean
        Dim pk As IEnumerable(Of String) = Sydadex.Sql.ExtensionesDeEnumerable.EmptyIfNull(join.Table1?.PkColumns)
        Dim foreignColumns As IEnumerable(Of String) = join.UsingColumnsTable1.EmptyIfNull
        Return pk.Count > 0 AndAlso pk.Count = foreignColumns.Count AndAlso pk.All(Function(field) foreignColumns.Contains(field))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsOneToOneForeignKey(join As JoinBase) As Boolean
        ' Both sides must pass the primary-key check, as well as IsUsingForeignKey.
        Return join.Table1FieldsArePk AndAlso join.Table2FieldsArePk AndAlso join.IsUsingForeignKey
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Table2FieldsAreUnique(join As IJoin) As Boolean
        Dim foreignColumns As IEnumerable(Of String) = join.UsingColumnsTable2.EmptyIfNull
        Dim t2 As ITable = join.Table2
        Dim t2c As ICommonTable = Nothing
        ' Only an ICommonTable exposes Indexes; other tables can pass only through the primary-key
        ' check.
        If TypeOf t2 Is ICommonTable Then t2c = t2
        If Table2FieldsArePk(join) Then
            Return True
        ElseIf foreignColumns.Count = 1 AndAlso t2c IsNot Nothing Then
            ' With one using column, a one-column primary or unique index on that column is
            ' enough.
            Dim index As TableIndex = t2c.Indexes.EmptyIfNull.FirstOrDefault(Function(i) i.ColumnsCount = 1 AndAlso i.Column.EsEquivalente(foreignColumns.Single))
            Return index IsNot Nothing AndAlso (index.IsPrimary OrElse index.IsUnique)
        Else
            Return False
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CreateForeignKeyCode(join As IJoin, onDeleteAction As String) As String
        ' A subquery has no table name to alter or reference.
        If join.Table1.IsSubquery OrElse join.Table2.IsSubquery Then Throw New NotImplementedException
        Dim sql As New List(Of String)
        sql.Add($"ALTER TABLE {join.Table1.TableName}")
        sql.Add($"ADD CONSTRAINT FOREIGN KEY ({join.UsingColumnsTable1.JoinComma})")
        sql.Add($"REFERENCES {join.Table2.TableName}({join.UsingColumnsTable2.JoinComma})")
        ' With no action, the statement ends at REFERENCES; parts are joined by spaces into one
        ' line.
        If onDeleteAction.IsNotNullOrEmpty Then sql.Add($"ON DELETE {onDeleteAction}")
        Return sql.Join(" ")
    End Function

End Module
