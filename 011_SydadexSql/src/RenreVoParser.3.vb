' Builds syntax tree nodes for FROM clauses, joins, columns, cells, ETL options and load
' statements. Each override receives the tokens of one grammar reduction and returns the node for
' it. Later reductions read that node back from their own token lists, either by index or by type.
' Optional rules return Nothing, an empty node, a Boolean or an enum value, so the enclosing rule
' finds a value at a fixed index. List rules start from one element and grow as further reductions
' arrive.
Imports Sydadex.Sql.GoldParser
Imports Sydadex.Sql.Scripts

Partial Friend Class RenreVoParser
    Inherits TemplateParser

    ''' <summary>
    ''' Token 0 is not read. Tokens 1 to 3 are the table, the join list and the snowflake check. The
    ''' check is stored on the join list rather than on the FromClause, so it is reached through
    ''' Joins.
    ''' </summary>
    Protected Overrides Function CreateRule_Fromclause_From2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim FromTable = DirectCast(Tokens.Item(1), QueryTable)
        Dim Joins = DirectCast(Tokens.Item(2), QueryJoinList)
        Joins.CheckSnowflake = DirectCast(Tokens.Item(3), Checksnowflake)
        Return New FromClause(FromTable, Joins)
    End Function

    ''' <summary>
    ''' Empty alternative with no argument list, so CreateRule_Resultset and
    ''' CreateRule_Tablenameasalias receive Nothing at index 1.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionlistoptional(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the list between the parentheses through unchanged; indices 0 and 2 hold the
    ''' parentheses.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionlistoptional_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.Item(1)
    End Function


    ''' <summary>
    ''' Pairs the result set at index 0 with the alias at index 1.
    ''' </summary>
    Protected Overrides Function CreateRule_Fromtable(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim ResultSet = DirectCast(Tokens.Item(0), ResultSet)
        Dim [Alias] = DirectCast(Tokens.Item(1), TableAliasName)
        Return New QueryTable(ResultSet, [Alias])
    End Function

    ''' <summary>
    ''' Name, columns and filter are read by typed position 0, 2 and 3, and the optional argument
    ''' list by index 1. The constructor takes the argument list second, so its argument order
    ''' differs from token order.
    ''' </summary>
    Protected Overrides Function CreateRule_Resultset(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim fTableName = Tokens.Item(Of TableName)(0)
        Dim fColumns = Tokens.Item(Of TableColumns)(2)
        Dim fFilter = Tokens.Item(Of TableFilter)(3)
        Dim ExpressionList = DirectCast(Tokens.Item(1), ExpressionList)
        Return New TableFilteredResultSet(fTableName, ExpressionList, fColumns, fFilter)
    End Function

    ''' <summary>
    ''' A result set given directly by a script node is wrapped as a custom result set.
    ''' </summary>
    Protected Overrides Function CreateRule_Resultset2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New CustomResultSet(DirectCast(Tokens.Item(0), ScriptNode))
    End Function

    ''' <summary>
    ''' Index 1 is the subquery between the parentheses.
    ''' </summary>
    Protected Overrides Function CreateRule_Resultset_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New SubqueryResultSet(DirectCast(Tokens.Item(1), ScriptNode))
    End Function

    ''' <summary>
    ''' Index 2 skips the OPENROWSET keyword and the opening parenthesis to reach the assignment
    ''' list inside.
    ''' </summary>
    Protected Overrides Function CreateRule_Resultset_Openrowset_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New OpenRowsetResultSet(DirectCast(Tokens.Item(2), AssignmentList))
    End Function

    ''' <summary>
    ''' The table list and the Boolean flag are located by type instead of by index.
    ''' </summary>
    Protected Overrides Function CreateRule_Resultset_Union_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New UnionResultset(Tokens.GetItem(Of QueryTableList)(), Tokens.GetItem(Of Boolean)())
    End Function

    Protected Overrides Function CreateRule_Tablenameasalias(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New TableIdentifierAsAlias(DirectCast(Tokens.Item(0), TableName), DirectCast(Tokens.Item(1), ExpressionList), DirectCast(Tokens.Item(2), TableAliasName))
    End Function

    ''' <summary>
    ''' Starts a table list from a single table; the comma rule below builds longer lists.
    ''' </summary>
    Protected Overrides Function CreateRule_Fromtablelist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New QueryTableList(DirectCast(Tokens.Item(0), QueryTable))
    End Function

    ''' <summary>
    ''' Hands the whole token list to ScriptNodeList.Nuevo, which produces the extended list of
    ''' tables.
    ''' </summary>
    Protected Overrides Function CreateRule_Fromtablelist_Comma(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of QueryTable).Nuevo(Tokens)
    End Function

    ''' <summary>
    ''' REMOTE absent gives False and present gives True; CreateRule_Join_Join picks the flag up
    ''' with FirstItem(Of Boolean).
    ''' </summary>
    Protected Overrides Function CreateRule_Remote(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Remote_Remote(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return True
    End Function

    ''' <summary>
    ''' The remote flag is found by type, and the rest by index: 1 is the join type, 2 the sub type,
    ''' 4 the table and 5 the ON clause; index 3 is not read. CType unboxes the enum values returned
    ''' by the Jointype rules.
    ''' </summary>
    Protected Overrides Function CreateRule_Join_Join(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim Remote = Tokens.FirstItem(Of Boolean)()
        Return New QueryJoin(Remote, CType(Tokens.Item(1), JoinType), CType(Tokens.Item(2), JoinSubType), DirectCast(Tokens.Item(4), QueryTable), DirectCast(Tokens.Item(5), OnClause))
    End Function

    ''' <summary>
    ''' ON form: the predicate list alone becomes the clause.
    ''' </summary>
    Protected Overrides Function CreateRule_On_On(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New OnClause(Tokens.GetItem(Of PredicateList)())
    End Function

    ''' <summary>
    ''' USING form: the trailing predicate list from the optional AND rule is stored on the using
    ''' definition before wrapping. The OnClause therefore carries both the columns and the extra
    ''' condition, which is Nothing when CreateRule_Optionaland matched.
    ''' </summary>
    Protected Overrides Function CreateRule_On_Using(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim Clause = Tokens.Item(Of UsingDefinition)(1)
        Clause.OptionalAnd = Tokens.LastItem(Of PredicateList)()

        Return New OnClause(Clause)
    End Function

    ''' <summary>
    ''' Single-column USING without parentheses, reduced to the same UsingDefinition shape as the
    ''' parenthesized form.
    ''' </summary>
    Protected Overrides Function CreateRule_Usingdefinition(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim TableName As TableAliasName = Nothing
        Dim Column = Tokens.SingleItem(Of ColumnName)()
        Dim t = Column.OnlyTableName

        ' A qualified column such as t.id is split: t becomes the table alias and only id stays as
        ' the column. An unqualified column leaves TableName as Nothing.
        If t IsNot Nothing Then
            Column = New ColumnName(Column.OnlyColumnName)
            TableName = New TableAliasName(t)
        End If

        Dim colmodel = New ColumnAndAlias(Column)

        ' Wraps the one column in a one-element list so consumers see a column list in both USING
        ' forms.
        Dim ColList = New ColumnAndAliasList(colmodel)

        Return New UsingDefinition(TableName, ColList)
    End Function

    Protected Overrides Function CreateRule_Usingdefinition_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Parenthesized form: the alias is the first token and the column list sits at index 2,
        ' after the opening parenthesis.
        Return New UsingDefinition(DirectCast(Tokens.FirstItem(), TableAliasName), DirectCast(Tokens.Item(2), ColumnAndAliasList))
    End Function

    Protected Overrides Function CreateRule_Optionaland_And(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Yields the predicates after AND; the empty alternative below yields Nothing instead.
        Return Tokens.LastItem(Of PredicateList)()
    End Function

    Protected Overrides Function CreateRule_Optionaland(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Join_Cross_Join(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' CROSS JOIN, CROSS APPLY and OUTER APPLY take no ON clause; the table follows the two
        ' keywords at index 2.
        Return New QueryJoin(DirectCast(Tokens.Item(2), QueryTable), JoinType.CrossJoin)
    End Function

    Protected Overrides Function CreateRule_Join_Cross_Apply(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New QueryJoin(DirectCast(Tokens.Item(2), QueryTable), JoinType.CrossApply)
    End Function

    Protected Overrides Function CreateRule_Join_Outer_Apply(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New QueryJoin(DirectCast(Tokens.Item(2), QueryTable), JoinType.OuterApply)
    End Function

    Protected Overrides Function CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Index 2 is the column before FOR, 4 the column after FOR, and 7 the column list inside
        ' the second pair of parentheses. Index 11 is the alias after both closing parentheses.
        Return New Unpivot(DirectCast(Tokens.Item(2), ColumnName), DirectCast(Tokens.Item(4), ColumnName), DirectCast(Tokens.Item(7), ColumnNameList), DirectCast(Tokens.Item(11), TableAliasName))
    End Function

    ''' <summary>
    ''' Right-recursive list: the tail list at index 1 is already built when the head join at index
    ''' 0 is added. For joins A B C the list is created with C, then B is added, then A.
    ''' </summary>
    Protected Overrides Function CreateRule_Joinlist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim c = DirectCast(Tokens.Item(1), QueryJoinList)
        c.Add(DirectCast(Tokens.Item(0), QueryJoin))
        Return c
    End Function

    ''' <summary>
    ''' Base case: a list holding only the last join.
    ''' </summary>
    Protected Overrides Function CreateRule_Joinlist2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New QueryJoinList(DirectCast(Tokens.Item(0), QueryJoin))
    End Function

    ''' <summary>
    ''' Each join type rule returns a boxed JoinType value, which CreateRule_Join_Join converts back
    ''' with CType.
    ''' </summary>
    Protected Overrides Function CreateRule_Jointype_Full(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return JoinType.FullJoin
    End Function

    Protected Overrides Function CreateRule_Jointype_Inner(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return JoinType.InnerJoin
    End Function

    Protected Overrides Function CreateRule_Jointype_Anti(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return JoinType.AntiJoin
    End Function

    Protected Overrides Function CreateRule_Jointype_Left(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return JoinType.LeftJoin
    End Function

    Protected Overrides Function CreateRule_Jointype_Semi(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return JoinType.SemiJoin
    End Function

    Protected Overrides Function CreateRule_Jointype_Right(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return JoinType.RightJoin
    End Function

    ''' <summary>
    ''' No column filter clause gives Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Columnfilterclause(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' CASE, FILTER and WHERE forms all have the shape keyword ( predicates ), so the predicates
    ''' are at index 2 and only the FilterType differs.
    ''' </summary>
    Protected Overrides Function CreateRule_Columnfilterclause_Case_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ColumnFilterClause(FilterType.CaseFilter, DirectCast(Tokens.Item(2), PredicateList))
    End Function

    Protected Overrides Function CreateRule_Columnfilterclause_Filter_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ColumnFilterClause(FilterType.FilterFilter, DirectCast(Tokens.Item(2), PredicateList))
    End Function

    Protected Overrides Function CreateRule_Columnfilterclause_Where_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ColumnFilterClause(FilterType.WhereFilter, DirectCast(Tokens.Item(2), PredicateList))
    End Function

    ''' <summary>
    ''' CALCULATE and COMPUTED forms start with a keyword, so expression, alias and properties sit
    ''' at 1, 2 and 3. The plain forms read them at 0, 1 and 2.
    ''' </summary>
    Protected Overrides Function CreateRule_Column_Calculate(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Column(DirectCast(Tokens.Item(1), Expression), DirectCast(Tokens.Item(2), ColumnAlias), ColumnSourceType.Calculate, DirectCast(Tokens.Item(3), ColumnProperties))
    End Function

    Protected Overrides Function CreateRule_Column_Computed(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Column(DirectCast(Tokens.Item(1), Expression), DirectCast(Tokens.Item(2), ColumnAlias), ColumnSourceType.Computed, DirectCast(Tokens.Item(3), ColumnProperties))
    End Function

    Protected Overrides Function CreateRule_Column(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim Value = Tokens.Item(Of Expression)(0)
        Dim [Alias] = Tokens.Item(Of ColumnAlias)(1)

        Return New Column(Value, [Alias], ColumnSourceType.Normal, DirectCast(Tokens.Item(2), ColumnProperties))
    End Function

    ''' <summary>
    ''' Assignment form name = expression: the left-hand name becomes the alias and the expression
    ''' is at index 2. No column definition and no properties are passed.
    ''' </summary>
    Protected Overrides Function CreateRule_Column_Eq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim Value = Tokens.Item(Of Expression)(2)
        Dim ColAlias As ColumnName = Tokens.Item(Of ColumnName)(0)

        Return New Column(Value, New ColumnAlias(ColAlias, CType(Nothing, ColumnDefinition)))
    End Function

    Protected Overrides Function CreateRule_Simplecolumn(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Column(DirectCast(Tokens.Item(0), Expression), DirectCast(Tokens.Item(1), ColumnAlias), ColumnSourceType.Normal, DirectCast(Tokens.Item(2), ColumnProperties))
    End Function

    ''' <summary>
    ''' This column alternative yields Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Column2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Cell(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Expression at index 0 with its alias at index 1.
        Return New Cell(DirectCast(Tokens.Item(0), Expression), DirectCast(Tokens.Item(1), ColumnAlias))
    End Function

    Protected Overrides Function CreateRule_Cell_Eq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Variable = expression form: the variable is at index 0 and the expression at index 2,
        ' past the equals sign.
        Return New Cell(DirectCast(Tokens.Item(0), VariableName), DirectCast(Tokens.Item(2), Expression))
    End Function

    Protected Overrides Function CreateRule_Cell2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' A cell holding only a rows value.
        Return New Cell(DirectCast(Tokens.Item(0), RowsValue))
    End Function

    Protected Overrides Function CreateRule_Celllist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Starts a cell list from one cell; the comma rule extends it through
        ' ScriptNodeList.Nuevo.
        Return New CellList(DirectCast(Tokens.Item(0), Cell))
    End Function

    Protected Overrides Function CreateRule_Celllist_Comma(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of Cell).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Column_Idendifier(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Throws as soon as the parser reduces this alternative, so any input matching it fails to
        ' parse.
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Optional USING ( tables ) clause: absent gives Nothing, and present wraps the table name
    ''' list at index 2.
    ''' </summary>
    Protected Overrides Function CreateRule_Additionaltable(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Additionaltable_Using_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New UsingClause(DirectCast(Tokens.Item(2), TableNameList))
    End Function

    Protected Overrides Function CreateRule_Columnassigment_Eq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Column = expression; the equals sign at index 1 is skipped.
        Return New ColumnAssigmentItem(DirectCast(Tokens.Item(0), ColumnName), DirectCast(Tokens.Item(2), Expression))
    End Function

    Protected Overrides Function CreateRule_Columnassigmentlist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Starts an assignment list from one item; the comma rule extends it through
        ' ScriptNodeList.Nuevo.
        Return New ColumnAsignmentList(DirectCast(Tokens.Item(0), ColumnAssigmentItem))
    End Function

    Protected Overrides Function CreateRule_Columnassigmentlist_Comma(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of ColumnAssigmentItem).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Etloptions(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Nine parts by index: partition at 0, WHEN MATCHED option at 1, four setting clauses at 2
        ' to 5 and three Booleans at 6 to 8. All are positional, so reordering the grammar symbols
        ' changes which constructor argument each fills.
        Return New EtlOptionsClause(Tokens.Item(Of PartitionClause)(0), Tokens.Item(Of AdvancedEtlOption)(1), Tokens.Item(Of SettingClause)(2), Tokens.Item(Of SettingClause)(3), Tokens.Item(Of SettingClause)(4), Tokens.Item(Of SettingClause)(5), Tokens.Item(Of Boolean)(6), Tokens.Item(Of Boolean)(7), Tokens.Item(Of Boolean)(8))
    End Function

    Protected Overrides Function CreateRule_Etlbasicoptions(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Identity and partition are found by type, while the three Booleans are read by index 2
        ' to 4.
        Return New EtlOptionsClause(Tokens.GetItem(Of OptionalIdentity)(), Tokens.GetItem(Of PartitionClause)(), Tokens.Item(Of Boolean)(2), Tokens.Item(Of Boolean)(3), Tokens.Item(Of Boolean)(4))
    End Function

    Protected Overrides Function CreateRule_Optionalidentity_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Identity column and clustering type, both located by type.
        Return New OptionalIdentity(Tokens.GetItem(Of ColumnName)(), Tokens.GetItem(Of ClusteredType)())
    End Function


    ''' <summary>
    ''' The NO_ keyword present gives False and the empty alternative gives True, so the flag
    ''' defaults to True and the keyword switches it off. The alter and bk pairs below follow the
    ''' same pattern.
    ''' </summary>
    Protected Overrides Function CreateRule_Noaudit_No_audit(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Noaudit(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Noalter_No_alter(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Noalter(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Nobk_No_bk(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Nobk(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return True
    End Function

    ''' <summary>
    ''' No identity clause gives Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionalidentity(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' No WHEN MATCHED clause gives Nothing for the advanced option at index 1 of
    ''' CreateRule_Etloptions.
    ''' </summary>
    Protected Overrides Function CreateRule_Whenmatchedclause(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Whenmatchedclause_Whenmatched_And_Then_Delete(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The condition after AND is at index 2; the Boolean is True for THEN DELETE and False for
        ' THEN UPDATE.
        Return New AdvancedEtlOption(DirectCast(Tokens.Item(2), PredicateList), True)
    End Function

    Protected Overrides Function CreateRule_Whenmatchedclause_Whenmatched_And_Then_Update(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New AdvancedEtlOption(DirectCast(Tokens.Item(2), PredicateList), False)
    End Function

    Protected Overrides Function CreateRule_Loadtype_Deleteandinsert(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Each load type rule maps its keyword to one boxed EtlType value.
        Return EtlType.DeleteInsert
    End Function

    Protected Overrides Function CreateRule_Loadtype_Insert(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Index 1 holds a Boolean from an optional modifier: True turns plain INSERT into
        ' InsertAll, and False keeps Insert.
        If CBool(Tokens.Item(1)) Then
            Return EtlType.InsertAll
        End If
        Return EtlType.Insert
    End Function

    Protected Overrides Function CreateRule_Loadtype_Merge(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return EtlType.Upsert
    End Function

    Protected Overrides Function CreateRule_Loadtype_Truncateandinsert(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return EtlType.TruncateInsert
    End Function

    Protected Overrides Function CreateRule_Loadtype_Update(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return EtlType.Update
    End Function

    Protected Overrides Function CreateRule_Loadtype_Updateall(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return EtlType.UpdateAll
    End Function

    Protected Overrides Function CreateRule_Loadtype_Updatehistory(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return EtlType.UpdateHistory
    End Function

    Protected Overrides Function CreateRule_Into(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The optional INTO keyword becomes text: an empty string when absent and "INTO" when
        ' present.
        Return String.Empty
    End Function

    Protected Overrides Function CreateRule_Into_Into(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return "INTO"
    End Function

    Protected Overrides Function CreateRule_Loadtype_Delete(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return EtlType.Delete
    End Function


    Protected Overrides Function CreateRule_Settingmodifiedclause(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Empty setting alternatives still create a SettingClause of the matching type with no
        ' assignments, so consumers get a typed node rather than Nothing.
        Return New SettingClause(SettingType.Always)
    End Function

    Protected Overrides Function CreateRule_Settinginsertclause(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New SettingClause(SettingType.OnInsert)
    End Function

    Protected Overrides Function CreateRule_Settinginsertclause_Wheninsert_Then_Set(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Assignments at index 3 follow the WHEN keyword, THEN and SET; only the SettingType
        ' differs between the insert, modified and update forms.
        Return New SettingClause(SettingType.OnInsert, DirectCast(Tokens.Item(3), ColumnAsignmentList))
    End Function

    Protected Overrides Function CreateRule_Settingmodifiedclause_Whenmodified_Then_Set(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New SettingClause(SettingType.Always, DirectCast(Tokens.Item(3), ColumnAsignmentList))
    End Function

    Protected Overrides Function CreateRule_Settingupdateclause(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New SettingClause(SettingType.OnUpdate)
    End Function

    Protected Overrides Function CreateRule_Settingupdateclause_Whenupdate_Then_Set(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New SettingClause(SettingType.OnUpdate, DirectCast(Tokens.Item(3), ColumnAsignmentList))
    End Function

    Protected Overrides Function CreateRule_Settingdeleteclause_Whenmissing_Then_Delete(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' WHEN MISSING … THEN DELETE: Delete is set, and the optional condition at index 1 is kept
        ' as WhenMissingAnd.
        Return New SettingClause(SettingType.OnMissing) With {
                    .Delete = True,
                    .WhenMissingAnd = DirectCast(Tokens.Item(1), WhenMatchedAnd)
                }
    End Function

    Protected Overrides Function CreateRule_Settingdeleteclause_Whenmissing_Then_Set(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' SET form: the condition is at index 1 and the assignments at index 4, one position later
        ' than the other WHEN forms because of the condition. Delete is not set here.
        Return New SettingClause(SettingType.OnMissing, DirectCast(Tokens.Item(4), ColumnAsignmentList)) With {
                    .WhenMissingAnd = DirectCast(Tokens.Item(1), WhenMatchedAnd)
                }
    End Function

    Protected Overrides Function CreateRule_Settingdeleteclause(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' No WHEN MISSING clause: an OnMissing setting with Delete explicitly False and no
        ' assignments.
        Return New SettingClause(SettingType.OnMissing) With {
                    .Delete = False
                }
    End Function


    Protected Overrides Function CreateRule_Optionalpartition(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' A present partition passes through; the empty alternative below creates an empty
        ' PartitionClause instead of Nothing.
        Return Tokens.FirstItem(Of PartitionClause)()
    End Function

    Protected Overrides Function CreateRule_Optionalpartition2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New PartitionClause()
    End Function


    Protected Overrides Function CreateRule_Deleteandinsertstm_Deleteandinsert(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' All four parts are located by type. Delete-and-insert gets its own node type, while
        ' truncate-and-insert below uses the generic EtlStatement.
        Return New DeleteAndInsertStm(Tokens.GetItem(Of TableName)(), Tokens.GetItem(Of EtlOptionsClause)(), Tokens.GetItem(Of DeclareList)(), Tokens.GetItem(Of Source)())
    End Function

    Protected Overrides Function CreateRule_Truncateandinsertstm_Truncateandinsert(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim EtlOptions = Tokens.GetItem(Of EtlOptionsClause)()

        ' Built as a generic EtlStatement tagged TruncateInsert, with the same four typed parts as
        ' delete-and-insert.
        Return New EtlStatement(EtlType.TruncateInsert, Tokens.GetItem(Of TableName)(), EtlOptions, Tokens.GetItem(Of DeclareList)(), Tokens.GetItem(Of Source)())
    End Function

    Protected Overrides Function CreateRule_Partition_Partition_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The predicate list inside PARTITION ( … ) is at index 2.
        Return New PartitionClause(DirectCast(Tokens.Item(2), PredicateList))
    End Function


    Protected Overrides Function CreateRule_Tablename_Identifier(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The name text is taken from token 0.
        Return New TableName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Declarestrategystm_Declare_Strategy(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The strategy is at index 2, after the DECLARE and STRATEGY keywords.
        Return New DeclareStrategyStatement(DirectCast(Tokens.Item(2), Strategy))
    End Function

    Protected Overrides Function CreateRule_Strategyproperties(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' A present property set passes through; the empty alternative below yields a new empty
        ' StrategyProperties.
        Return Tokens.FirstItem(Of StrategyProperties)()
    End Function

    Protected Overrides Function CreateRule_Strategyproperties2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New StrategyProperties()
    End Function

    Protected Overrides Function CreateRule_Strategyproperty(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Each single-symbol strategy property alternative passes its only child value through
        ' unchanged.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Strategyproperty2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem()
    End Function

End Class
