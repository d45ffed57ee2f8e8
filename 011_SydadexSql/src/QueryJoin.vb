' Models one join of a FROM clause: the joined table, its ON or USING clause, and the join type,
' subtype and remote flag. JoinCode renders the join. CheckCode renders it as LEFT JOIN and
' rejects RIGHT and FULL joins. For AntiJoin and SemiJoin in SQL output, JoinCode returns Nothing
' and PredicateCode gives an EXISTS subquery instead. ToJoin packs both aliases, the predicate and
' the USING columns into a cached Join.
Imports Sydadex.Sql.Execution

<SerializationPriority(SerializationPriorities.NoDeserialize)>
Friend Class QueryJoin
    Inherits ScriptNode

    Public Property JoinSubtype As JoinSubType

    ''' <summary>
    ''' Unpivot is kept by the parameterless constructor.
    ''' </summary>
    Public Property JoinType As JoinType = JoinType.Unpivot
    Friend FromTable As QueryTable
    Friend OnClause As OnClause

    Sub New()

    End Sub

    Sub New(tabla As QueryTable, crossJoinType As JoinType)
        Me.JoinType = crossJoinType
        Me.FromTable = tabla
    End Sub

    ''' <summary>
    ''' Only the five-argument constructor sets IsRemote, which adds a "REMOTE " prefix in non-SQL
    ''' output.
    ''' </summary>
    Public ReadOnly Property IsRemote As Boolean = False

    Public Sub New(isRemote As Boolean, tipo As JoinType, subtipo As JoinSubType, tabla As QueryTable, where As OnClause)
        Me.IsRemote = isRemote
        Me.JoinType = tipo
        Me.FromTable = tabla
        Me.OnClause = where
        JoinSubtype = subtipo
    End Sub

    ReadOnly Property Predicate As IExpression
        Get
            Return Me.OnClause?.Predicate
        End Get
    End Property

    Friend Function PrimerCampoPropio() As ITableColumn
        ' With USING, the first USING column of FromTable is returned. Otherwise the first
        ' ON-clause column whose table alias matches FromTable's alias is returned, or Nothing if
        ' none matches.
        If Me.OnClause IsNot Nothing Then
            If OnClause.UsingDefinition IsNot Nothing Then
                Return TableColumn.Create(Me.FromTable.ToTable(), OnClause.UsingDefinition.CamposUsing.First)
            End If

            For Each subexpr In Me.OnClause.Subexpresiones
                For Each camp In subexpr.Campos
                    If camp.Table.TableAlias.EsEquivalente(Me.FromTable.TableAlias) Then
                        Return camp
                    End If
                Next
            Next

        End If


        Return Nothing
    End Function

    Friend Function CamposJoin() As IEnumerable(Of String)
        If OnClause IsNot Nothing Then
            Return OnClause.CamposJoin
        End If

        Return {}
    End Function


    Private Function TableCode(config As Config) As String
        Dim codigoTabla = Me.FromTable.Code(config)

        ' A multi-line parenthesised table is re-indented: the opening parenthesis is kept, and
        ' every line after it is trimmed and prefixed with a carriage return and a tab.
        If codigoTabla.SQL.Lineas.Count > 1 And codigoTabla.SQL.StartsWith("(") Then
            Dim Lineas = codigoTabla.SQL.Substring(1).Lineas.Select(Function(s) vbCr & vbTab & s.Trim).ToList
            Return "(" & String.Join("", Lineas)
        End If

        Return codigoTabla.SQL
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return JoinCode(False, config)
    End Function


    Friend Overridable Function JoinCode(remote As Boolean, config As Config) As SqlString
        If Me.JoinType = JoinType.CrossJoin Then
            Return $"CROSS JOIN {Me.FromTable.Code(config)}"
        ElseIf Me.JoinType = JoinType.CrossApply Then
            Return $"CROSS APPLY {Me.FromTable.Code(config)}"
        ElseIf Me.JoinType = JoinType.OuterApply Then
            Return $"OUTER APPLY {Me.FromTable.Code(config)}"
        ElseIf Me.JoinType = JoinType.AntiJoin And config.IsSql Then
            Return Nothing
        ElseIf Me.JoinType = JoinType.SemiJoin AndAlso config.IsSql Then
            Return Nothing
        Else
            Dim FromCode = Me.FromTable.TableCode(remote, config)
            ' Multi-line table text goes through AgregaTabulado with the join keyword; single-line
            ' text stays on one line as keyword, table and ON clause.
            If FromCode.Lineas.Count > 1 Then
                Dim joinText = Me.TipoRelacion(config) & " "
                Return $"{joinText.AgregaTabulado(FromCode)} {Me.ClausulaOn(config)}"
            Else
                Return $"{Me.TipoRelacion(config)} {FromCode} {Me.ClausulaOn(config)}"
            End If
        End If
    End Function


    Function PredicateCode(config As Config) As String
        If config.IsSql And {JoinType.AntiJoin, JoinType.SemiJoin}.Contains(JoinType) Then
            ' A SemiJoin on table T gives "EXISTS (SELECT 1 FROM T WHERE <on>)", and an AntiJoin
            ' adds "NOT " in front. Outside SQL, or for other join types, the result is Nothing.
            Dim Sql = $"EXISTS (SELECT 1 FROM {TableCode(config)} WHERE {OnClause.Code(config)})"
            If JoinType = JoinType.AntiJoin Then
                Sql = "NOT " & Sql
            End If

            Return Sql
        End If

        Return Nothing
    End Function


    Friend Overridable Function CheckCode(config As Config) As String
        If Me.JoinType = JoinType.CrossJoin Then
            Return $"CROSS JOIN {Me.FromTable.Code(config)}"
        ElseIf Me.JoinType = JoinType.CrossApply Then
            Return $"CROSS APPLY {Me.FromTable.Code(config)}"
        ElseIf Me.JoinType = JoinType.OuterApply Then
            Return $"OUTER APPLY {Me.FromTable.Code(config)}"
        ElseIf Me.JoinType = JoinType.RightJoin Or
            Me.JoinType = JoinType.FullJoin Then
            Throw New SydadexException("UN snowflake no puede tener RIGHT JOINs ni FULL JOINs")
        Else
            Dim FromCode = Me.FromTable.Code(config)
            If FromCode.Lineas.Count > 1 Then
                Dim joinText = "LEFT JOIN "
                Return $"{joinText.AgregaTabulado(FromCode)} {Me.ClausulaOn(config)}"
            Else
                Return $"LEFT JOIN {FromCode} {Me.ClausulaOn(config)}"
            End If
        End If
    End Function

    Function ClausulaOn(config As Config) As String
        Dim Sql = Me.OnClause.Code(config).SQL

        ' Outside SQL, a USING clause is written as is and any other clause gets ON. In SQL,
        ' parentheses are added only when FromTable's ResultSet is a TableFilteredResultSet and
        ' the text does not already start with "(" and end with ")". For example, "a = b" becomes
        ' "ON (a = b)".
        If (Not config.IsSql) And OnClause.EsUsing Then
            Return Sql
        ElseIf (Not config.IsSql) Then
            Return $"ON {Sql}"
        ElseIf TypeOf (Me.FromTable.ResultSet) IsNot TableFilteredResultSet Then
            Return $"ON {Sql}"
        ElseIf Sql.StartsWith("(") And Sql.EndsWith(")") Then
            Return $"ON {Sql}"
        Else
            Return $"ON ({Sql})"
        End If

    End Function

    Property ClausulaWhere As String
        Get
            ' Nothing when there is no ON clause or it has no predicate.
            If Me.OnClause?.Predicate Is Nothing Then
                Return Nothing
            End If

            Return Me.OnClause.Predicate.CodeRenreVo()
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    Private ReadOnly Property UsingColumnsTable1 As IEnumerable(Of String)
        Get
            Return Me.OnClause?.UsingColumnsTable1
        End Get
    End Property

    Private ReadOnly Property UsingColumnsTable2 As IEnumerable(Of String)
        Get
            Return Me.OnClause?.UsingColumnsTable2
        End Get
    End Property

    Private ReadOnly Property TableAlias1 As String
        Get
            Return Me.FromTable1?.TableAlias
        End Get
    End Property

    Private ReadOnly Property TableAlias2 As String
        Get
            Return Me.FromTable2?.TableAlias
        End Get
    End Property

    Function FromTable1() As QueryTable
        If Me.OnClause Is Nothing Then
            Return Nothing
        End If

        ' The first ON-clause alias not equivalent to FromTable's alias is taken as the other side
        ' of the join.
        Dim toAlias = Me.OnClause.Tablas.FirstOrDefault(Function(t) Not t.EsEquivalente(Me.FromTable.TableAlias))

        ' Aliases compare as names: [columns] is columns, whatever the case.
        If toAlias Is Nothing Then
            Return Nothing
        End If

        ' That alias is matched against the non-null tables of the enclosing select's FROM clause,
        ' and the first match is used.
        Return SelectStm.FromClause.Tables.SkipNulls.Where(Function(ft) ft.TableAlias.EsEquivalente(toAlias)).FirstOrDefault
    End Function

    Function FromTable2() As QueryTable
        Return Me.FromTable
    End Function

    Private Function TipoRelacion(config As Config) As String
        If config.IsSql Then
            Return Me.JoinType.DescriptionAttribute
        Else
            ' JoinFlavour keeps the join type's plain description. Any other subtype puts its own
            ' description before the word JOIN.
            If Me.JoinSubtype = JoinSubType.JoinFlavour Then
                Return If(Me.IsRemote, "REMOTE ", "") & Me.JoinType.DescriptionAttribute
            Else
                Return If(Me.IsRemote, "REMOTE ", "") & Me.JoinType.DescriptionAttribute.Replace("JOIN", Me.JoinSubtype.DescriptionAttribute & " JOIN")
            End If
        End If
    End Function

    Private _Join As IJoin

    Function ToJoin() As IJoin
        ' The Join is built on the first call and reused, so later changes to OnClause or
        ' FromTable do not reach it.
        If _Join Is Nothing Then
            _Join = New Join With {
                .TableAlias1 = Me.TableAlias1,
                .TableAlias2 = Me.TableAlias2,
                .JoinType = Me.JoinType,
                .Predicate = Me.Predicate,
                .UsingColumnsTable1 = Me.UsingColumnsTable1,
                .UsingColumnsTable2 = Me.UsingColumnsTable2
            }
        End If
        Return _Join
    End Function

End Class
