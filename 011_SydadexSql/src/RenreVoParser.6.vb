' Turns reduced grammar rules into syntax-tree values. Each override receives the tokens of one
' rule's right-hand side and picks its children either by fixed position or by type. It returns a
' node, a flag, an enum value, a string or Nothing. Optional productions return a default such as
' Nothing, False, an enum None, "" or an empty list, so a parent rule reading that position always
' finds something of a known shape. Results become Tokens items of later reductions; for example,
' CreateModifiers values end up in the IfNotExists and Modifier properties. The methods share no
' state, and none of them reads config.
Imports Sydadex.Sql.GoldParser

Partial Friend Class RenreVoParser
    Inherits TemplateParser

    ''' <summary>
    ''' Positions follow the rule name. CREATE and SCHEMA sit at 0 and 1, the modifier at 2, the
    ''' schema name at 3 and AUTHORIZATION at 4. The value at 5 becomes the second constructor
    ''' argument.
    ''' </summary>
    Protected Overrides Function CreateRule_Createschemastm_Create_Schema_Authorization(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The value at 2 is assigned through the object initializer, so whatever the modifier rule
        ' produced there must be acceptable to the IfNotExists property.
        Dim ine = Tokens.Item(2)
        Return New CreateSchema(Tokens.Item(3), Tokens.Item(5)) With {.IfNotExists = ine}
    End Function

    Protected Overrides Function CreateRule_Uniqueconstraint(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Positions 0 to 3 are passed in order. If the rule gains a token, every later index
        ' shifts and this call must change with it.
        Return New UniqueConstraint(Tokens.Item(0), Tokens.Item(1), Tokens.Item(2), Tokens.Item(3))
    End Function

    Protected Overrides Function CreateRule_Foreignconstraint_References(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Position 1 is skipped, matching the REFERENCES keyword in the rule name. The item before
        ' it and the three items after it are passed on.
        Return New ForeignConstraint(Tokens.Item(0), Tokens.Item(2), Tokens.Item(3), Tokens.Item(4))
    End Function

    Protected Overrides Function CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns only the list inside FOREIGN KEY ( … ), at position 3. The empty alternative
        ' below returns Nothing, so whatever consumes this slot must accept Nothing.
        Return Tokens.Item(3)
    End Function

    Protected Overrides Function CreateRule_Optionalforeignkey(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Defaultconstraint_Default(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' DEFAULT sits at 0, so the value at 1 is the only argument.
        Return New DefaultConstraint(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Checkconstraint_Check_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The typed read takes position 2, which lies between CHECK, "(" and ")".
        Return New CheckConstraint(Tokens.Item(Of PredicateList)(2))
    End Function

    Protected Overrides Function CreateRule_Referencedcolumns_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Both Referencedcolumns alternatives yield a RefColumns, so consumers always get an
        ' object. Without parentheses, its column list is Nothing rather than an empty list.
        Return New RefColumns(Tokens.Item(Of ColumnNameList)(1))
    End Function

    Protected Overrides Function CreateRule_Referencedcolumns(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New RefColumns(Nothing)
    End Function

    Protected Overrides Function CreateRule_Createschemastm_Create_Schema(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same layout as the AUTHORIZATION variant, with the modifier at 2 and the name at 3. The
        ' owner argument is Nothing here.
        Dim ine = Tokens.Item(2)
        Return New CreateSchema(Tokens.Item(3), Nothing) With {.IfNotExists = ine}
    End Function

    Protected Overrides Function CreateRule_Constraintcolumn(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New ConstraintColumn(Tokens.Item(0), Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Schemaname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Identifier rules take the token text through GetString and wrap it in a typed name. Most
        ' other rules pass token items on directly.
        Return New SchemaName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Executedynamicstm_Execute_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The expression between "(" and ")" sits at position 2 and is passed as is.
        Return New ExecuteDynamicStm(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Altertablestm_Alter_Table(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Dispatches on the runtime type of the alteration at position 3, with the table name at 2
        ' in both branches. If the alteration is a CreateColumnList, ALTER TABLE becomes a
        ' CreateTable node; anything else becomes an AlterTableStatement. The parenthesised
        ' Tablealteration alternative returns its inner item unwrapped, so this check sees that
        ' item's own type.
        If TypeOf Tokens.Item(3) Is CreateColumnList Then
            Return New CreateTable(Tokens.Item(2), Tokens.Item(3))
        Else
            Return New AlterTableStatement(Tokens.Item(2), Tokens.Item(3))
        End If
    End Function

    Protected Overrides Function CreateRule_Tablealteration_Add(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' ADD sits at 0, the modifier at 1 and the column definition at 2.
        Return New TableAlterationAddColumn(Tokens.Item(2)) With {.Modifier = Tokens.Item(1)}
    End Function

    Protected Overrides Function CreateRule_Ifnotexistsorreplace(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The empty alternative yields CreateModifiers.None, so the modifier slot is never
        ' Nothing. IF NOT EXISTS and OR REPLACE map to their own enum members.
        Return CreateModifiers.None
    End Function

    Protected Overrides Function CreateRule_Ifnotexistsorreplace_If_Not_Exists(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return CreateModifiers.IfNotExists
    End Function

    Protected Overrides Function CreateRule_Ifnotexistsorreplace_Or_Replace(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return CreateModifiers.OrReplace
    End Function

    Protected Overrides Function CreateRule_Defaultcolumnconstraint_For(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Position 1 is skipped, matching FOR. The items at 0 and 2 become the two constructor
        ' arguments.
        Return New DefaultColumnConstraint(Tokens.Item(0), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Tablealteration_Alter_Column(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' ALTER COLUMN fills positions 0 and 1, and the definition sits at 2. Unlike ADD and DROP,
        ' no Modifier is set.
        Return New TableAlterationAlterColumn(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Tablealteration_Drop_Column(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' DROP and COLUMN fill positions 0 and 1. The modifier therefore sits at 2 and the target
        ' at 3, one position later than in the ADD rule.
        Return New TableAlterationDropColumn(Tokens.Item(3)) With {.Modifier = Tokens.Item(2)}
    End Function

    Protected Overrides Function CreateRule_Tablealteration_Drop_Constraint(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same layout as DROP COLUMN: modifier at 2, constraint at 3.
        Return New TableAlterationDropConstraint(Tokens.Item(3)) With {.Modifier = Tokens.Item(2)}
    End Function

    Protected Overrides Function CreateRule_Tablealteration_Drop_Index(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' This alternative reads no modifier; the target is at position 2.
        Return New TableAlterationDropIndex(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Tablealteration_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Strips the parentheses and returns the inner item at 1 unwrapped. The ALTER TABLE rule
        ' then type-checks that item directly.
        Return Tokens.Item(1)
    End Function

    Protected Overrides Function CreateRule_Truncatestm_Truncate_Table(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New TruncateStatement(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Specialfunction_Lparen_Rparen2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Position 0 is expected to hold a ToDateFunctions value from the Tdfunctionname rules
        ' below. The argument sits at 2, inside the parentheses.
        Return New ToDateValue(Tokens.Item(0), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Tdfunctionname_Qtd(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return ToDateFunctions.QTD
    End Function

    Protected Overrides Function CreateRule_Tdfunctionname_Td(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return ToDateFunctions.TD
    End Function

    Protected Overrides Function CreateRule_Tdfunctionname_Ytd(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return ToDateFunctions.YTD
    End Function

    Protected Overrides Function CreateRule_Tdfunctionname_Mtd(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return ToDateFunctions.MTD
    End Function

    Protected Overrides Function CreateRule_Assigment(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' SingleItem(Of Assignment) finds the Assignment among the tokens by type, whatever
        ' position it holds.
        Return Tokens.SingleItem(Of Assignment)()
    End Function

    Protected Overrides Function CreateRule_Assigment2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Builds an assignment from the name at 0 only and leaves Value unset.
        Return New Assignment(Tokens.Item(0))
    End Function

    Protected Overrides Function CreateRule_Propertyassigment_Eq(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Declaring value as ScriptNode makes the item at position 2, after the "=" at 1, be read
        ' as a ScriptNode before it is stored in Value.
        Dim value As ScriptNode = Tokens.Item(2)
        Return New Assignment(Tokens.Item(0)) With {.Value = value}
    End Function

    Protected Overrides Function CreateRule_Assigmentlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A single assignment starts a new AssignmentList.
        Return New AssignmentList(Tokens.Item(0))
    End Function

    Protected Overrides Function CreateRule_Assigmentlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The comma alternative hands the whole token sequence to ScriptNodeList(Of
        ' Assignment).Nuevo, which builds the resulting list from it.
        Return ScriptNodeList(Of Assignment).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Propertyname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New PropertyName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Optionalcollation(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Finds the Collation by type. The empty alternative returns Nothing, so collation
        ' consumers must accept Nothing.
        Return Tokens.GetItem(Of Collation)()
    End Function

    Protected Overrides Function CreateRule_Optionalcollation2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Collation_Collate(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Looks up the CollationName by type rather than position, so the place of the COLLATE
        ' keyword does not matter.
        Return New Collation(Tokens.GetItem(Of CollationName)())
    End Function

    Protected Overrides Function CreateRule_Collationname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New CollationName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Printstm_Print(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' PRINT sits at 0, and the printed item at 1.
        Return New PrintStm(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Freesqlstm_Sql(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' LastItem(Of TextValue) takes only the final TextValue in the rule. Any earlier TextValue
        ' items are not used.
        Return New FreeSql(Tokens.LastItem(Of TextValue)())
    End Function

    Protected Overrides Function CreateRule_Viewcontent(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A view body is either a UnionStatement or raw text. Each alternative returns its single
        ' item of that type unchanged.
        Return Tokens.SingleItem(Of UnionStatement)()
    End Function

    Protected Overrides Function CreateRule_Viewcontent2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem(Of TextValue)()
    End Function

    Protected Overrides Function CreateRule_Dropschemastm_Drop_Schema(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The name at position 3 is passed first and the Ifexists modifier at 2 second, the
        ' reverse of their token order.
        Return New DropSchema(Tokens.Item(3), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Droptablestm_Drop_Table(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same argument order as DROP SCHEMA: the name at 3, then the modifier at 2.
        Return New DropTable(Tokens.Item(3), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Ifexists(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Ifexists reuses CreateModifiers, giving None when absent and IfExists otherwise. Drop
        ' nodes therefore share the modifier type with the create rules.
        Return CreateModifiers.None
    End Function

    Protected Overrides Function CreateRule_Ifexists_If_Exists(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return CreateModifiers.IfExists
    End Function

    Protected Overrides Function CreateRule_Commitstm_Commit(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Position 1 holds the Transaction result, either "" or "TRANSACTION", so the node keeps
        ' whether the word was written.
        Return New CommitStatement(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Rollbackstm_Rollback(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same layout as COMMIT.
        Return New RollbackStatement(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Starttransactionstm_Begin_Transaction(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Each start variant stores the literal keyword text of the form that was parsed.
        Return New StartTransactionStatement("BEGIN TRANSACTION")
    End Function

    Protected Overrides Function CreateRule_Starttransactionstm_Start_Transaction(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New StartTransactionStatement("START TRANSACTION")
    End Function

    Protected Overrides Function CreateRule_Throwargument(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The throw argument is optional: it is the item at 0, or Nothing when absent.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Throwargument2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Throwstm_Throw(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' THROW sits at 0, and the optional argument at 1 may be Nothing.
        Return New ThrowStatement(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Raisestm_Raiserror_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' RAISERROR and "(" fill positions 0 and 1, so the argument list is at 2.
        Return New RaiseStatement(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Transaction(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns "" rather than Nothing when the word is absent, so COMMIT and ROLLBACK always
        ' receive a string.
        Return ""
    End Function

    Protected Overrides Function CreateRule_Transaction_Transaction(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return "TRANSACTION"
    End Function

    Protected Overrides Function CreateRule_Declarelogger_Declare_Semi(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' DECLARE sits at 0, the logger at 1 and the semicolon last.
        Return New DeclareLogger(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Logger_Logger(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The clause list is found by type as the last LoggerClauseList. The other parts are read
        ' by position: 2 and 3 go first, and 0 is passed last.
        Dim clauses = Tokens.LastItem(Of LoggerClauseList)()
        Return New DbLogger(Tokens.Item(2), Tokens.Item(3), clauses, Tokens.Item(0))
    End Function

    Protected Overrides Function CreateRule_Loggername_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New LoggerName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Optionalparameterlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Without parentheses, an empty ParameterIdentifierList is returned instead of Nothing, so
        ' consumers can iterate it directly.
        Return New ParameterIdentifierList()
    End Function

    Protected Overrides Function CreateRule_Optionalparameterlist_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(1)
    End Function

    Protected Overrides Function CreateRule_Emptyableexpressionlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The empty alternative below likewise returns a new empty ExpressionList rather than
        ' Nothing.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Emptyableexpressionlist2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New ExpressionList()
    End Function

    Protected Overrides Function CreateRule_Assertstm_Assert_Else(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' ASSERT sits at 0, the condition at 1 and ELSE at 2, with the else part at 3 and the
        ' remaining parts at 4 and 5. The version without ELSE passes Nothing and shifts those
        ' last two to 2 and 3.
        Return New AssertStm(Tokens.Item(1), Tokens.Item(3), Tokens.Item(4), Tokens.Item(5))
    End Function

    Protected Overrides Function CreateRule_Assertstm_Assert(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New AssertStm(Tokens.Item(1), Nothing, Tokens.Item(2), Tokens.Item(3))
    End Function

    Protected Overrides Function CreateRule_Assertelse(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Each Assertelse alternative returns its one token item unchanged.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Assertelse2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Assertelse3(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Assertsnowflake_Snowflake(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The SNOWFLAKE condition carries no data from the tokens.
        Return New AssertConditionSnowflake()
    End Function

    Protected Overrides Function CreateRule_Assertcondition(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Assertcondition2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Assertexists_That_Exists(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The flag at position 1 sits between THAT and EXISTS, and it is inverted. For example,
        ' True at 1 gives AssertConditionExists(False).
        Dim noexists = Tokens.Item(Of Boolean)(1)
        Return New AssertConditionExists(Not noexists)
    End Function

    Protected Overrides Function CreateRule_Assertpredicate(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The items at positions 0 and 1 are passed on as the two parts of the predicate
        ' condition.
        Return New AssertConditionPredicate(Tokens.Item(0), Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Allrows(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Allrows yields False when absent and True for ALL ROWS.
        Return False
    End Function

    Protected Overrides Function CreateRule_Allrows_All_Rows(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Includeindexcolumns(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The INCLUDE clause is optional and gives Nothing when absent. When present, the column
        ' list sits at 2, inside the parentheses.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Includeindexcolumns_Include_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New IncludeIndexColumns(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Optionalindexname(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An optional index name gives the IndexName found by type, or Nothing.
        Return Tokens.SingleItem(Of IndexName)()
    End Function

    Protected Overrides Function CreateRule_Optionalindexname2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Indexname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New IndexName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Unique(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Unique yields False when absent and True when UNIQUE is written.
        Return False
    End Function

    Protected Overrides Function CreateRule_Unique_Unique(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Orreplace(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Both OR REPLACE and OR ALTER map to True, so later code cannot tell the two forms apart.
        Return False
    End Function

    Protected Overrides Function CreateRule_Orreplace_Or_Replace(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Orreplace_Or_Alter(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Dropdatabasestm_Drop_Database(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' DROP DATABASE fills positions 0 and 1, so the database name is at 2.
        Return New DropDatabaseStm(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Alterdatabasestm_Alter_Database(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Both children are found by type through GetItem, so their positions do not matter.
        Return New AlterDatabaseStm(Tokens.GetItem(Of DbName)(), Tokens.GetItem(Of DatabaseAlteration)())
    End Function

    Protected Overrides Function CreateRule_Databasealteration(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The COLLATE form wraps only a Collation. The SET form below finds a parameter name, a
        ' String and a Termination by type.
        Return New DatabaseAlteration(Tokens.GetItem(Of Collation)())
    End Function

    Protected Overrides Function CreateRule_Databasealteration_Set_Semi(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New DatabaseAlteration(Tokens.GetItem(Of DatabaseParameterName)(), Tokens.GetItem(Of String)(), Tokens.GetItem(Of Termination)())
    End Function

    Protected Overrides Function CreateRule_Alterdatabasetermination_With(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' With WITH, the last item is returned, which is the Termination from the rules below.
        ' Without it, Termination.None is returned.
        Return Tokens.LastItem()
    End Function

    Protected Overrides Function CreateRule_Alterdatabasetermination(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Termination.None
    End Function

    Protected Overrides Function CreateRule_Termination_No_wait(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Termination.NoWait
    End Function

    Protected Overrides Function CreateRule_Termination_Rollback_Immediate(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Termination.RollbackImmediate
    End Function

    Protected Overrides Function CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The nine arguments are taken in a different order from the tokens, starting with 6, then
        ' 2, 3, 8, 10, 12, 1, 5 and 13. Positions 0, 4, 7, 9 and 11 are skipped, five in all,
        ' matching the five keywords and parentheses in the rule name.
        Return New CreateIndexStm(Tokens.Item(6), Tokens.Item(2), Tokens.Item(3), Tokens.Item(8), Tokens.Item(10), Tokens.Item(12), Tokens.Item(1), Tokens.Item(5), Tokens.Item(13))
    End Function

    Protected Overrides Function CreateRule_Partialindex(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A partial index is optional and gives Nothing when absent. The WHERE form takes the last
        ' PredicateList.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Partialindex_Where(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.LastItem(Of PredicateList)()
    End Function

    Protected Overrides Function CreateRule_Databaseparameter_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The parameter name text is read through GetString and wrapped in a
        ' DatabaseParameterName.
        Return New DatabaseParameterName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Databaseparametervalue(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return ""
    End Function

End Class
