' Turns grammar reductions into the script's syntax tree. Each override receives the child symbols
' of one matched production, the already built nodes or keyword values, and returns the object
' that stands for that production; a parent rule later reads that object back from its own Tokens.
' Most rules read children by position, so indexes count every symbol of the production, keywords
' and parentheses included; others ask for a child by type alone. Absent optional parts come back
' as Nothing, an empty list, String.Empty or EtlType.Undefined, and parent rules either pass these
' along or swap in a default. The CRONO UPDATE, INSERT and MERGE forms throw QueryException when
' the shared WITH prefix holds any item.
Imports Sydadex.Sql.GoldParser

Partial Friend Class RenreVoParser
	Inherits TemplateParser

	Protected Overrides Function CreateRule_Strategypropertylist(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Left-recursive case of the property list: the existing list and the new property are
		' both in Tokens, and ScriptNodeList.Nuevo merges them, while the single-property case
		' below starts a fresh StrategyProperties.
		Return ScriptNodeList(Of StrategyPropery).Nuevo(Tokens)
	End Function

	Protected Overrides Function CreateRule_Strategypropertylist2(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New StrategyProperties(CType(Tokens.SingleItem, StrategyPropery))
	End Function

	Protected Overrides Function CreateRule_Strategycolumns_Table_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Index 2 is the column list, after the TABLE keyword and the opening parenthesis at 0 and
		' 1.
		Return New AuditoryColumnStrategy(CType(Tokens.Item(2), CreateColumnList))
	End Function

	Protected Overrides Function CreateRule_Additem_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Without a leading boolean literal the add flag defaults to True; the item type sits at
		' index 1, after ADD.
		Return New AddItemStrategy(Tokens.Item(Of AddStrategyType)(1), True)
	End Function

	Protected Overrides Function CreateRule_Additem_Booleanliteral_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Only a literal that upper-cases to "YES" turns the flag on, so "yes" or "Yes" give True
		' and any other literal gives False; the item type moves to index 2 because the literal
		' now comes first.
		Dim addDefault As Boolean = Tokens.FirstData(Of String).ToUpperInvariant = "YES"
		Return New AddItemStrategy(Tokens.Item(Of AddStrategyType)(2), addDefault)
	End Function

	Protected Overrides Function CreateRule_Itemtype_Business_Key(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return AddStrategyType.AddBusinessKey
	End Function

	Protected Overrides Function CreateRule_Itemtype_Columns(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return AddStrategyType.AddColumns
	End Function


	Protected Overrides Function CreateRule_Itemtype_Create_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return AddStrategyType.AddCreateTable
	End Function

	Protected Overrides Function CreateRule_Strategy(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Index 1 is skipped, since it holds a separator between the name and the properties;
		' indexes 3 and 4 carry the ETL type and its options clause.
		Return New Strategy(CType(Tokens.Item(0), StrategyName), CType(Tokens.Item(2), StrategyProperties), CType(Tokens.Item(3), EtlType), CType(Tokens.Item(4), EtlOptionsClause))
	End Function

	Protected Overrides Function CreateRule_Strategyname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New StrategyName(Tokens.GetString(0))
	End Function

	Protected Overrides Function CreateRule_Loadstm_Load_With(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Every part is fetched by type, so optional pieces such as the create-columns clause or
		' the partition clause can be missing without shifting the others.
		Return New LoadStm(Tokens.GetItem(Of TableName), Tokens.GetItem(Of CreateTable), Tokens.GetItem(Of PartitionClause), Tokens.GetItem(Of StrategyName), Tokens.GetItem(Of StrategyProperties), Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source))
	End Function

	Protected Overrides Function CreateRule_Optionalcreatecolumns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New CreateTable(CType(Tokens.Item(1), CreateColumnList))
	End Function

	Protected Overrides Function CreateRule_Optionalcreatecolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The empty alternative of the column clause yields Nothing, so a LOAD without an explicit
		' column list carries no CreateTable node.
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Beginstm_Begin_End(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New BlockStatement(Tokens.Item(Of StatementList)(1))
	End Function

	Protected Overrides Function CreateRule_Begintrystm_Begin_Try_End(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Index 5 holds whatever CreateRule_Optionalcatch returned: the statement list from BEGIN
		' CATCH … END, or Nothing when no catch block is written.
		Return New BlockStatement(Tokens.Item(Of StatementList)(2), Tokens.Item(Of StatementList)(5))
	End Function

	Protected Overrides Function CreateRule_Optionalcatch_Begincatch_End(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Passes the inner statement list straight up, dropping the BEGIN CATCH and END keywords.
		Return Tokens.Item(1)
	End Function

	Protected Overrides Function CreateRule_Optionalcatch(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Catch_Catch(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Both catch alternatives return True and carry no other data.
		Return True
	End Function

	Protected Overrides Function CreateRule_Catch(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return True
	End Function

	Protected Overrides Function CreateRule_Source(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Index 0 is the materialize marker and index 1 the source table; this form has no column
		' list or filter.
		Dim table As TableName = CType(Tokens.Item(1), TableName)
		Return New Source(CType(Tokens.Item(0), Materialize), table)
	End Function

	Protected Overrides Function CreateRule_Source_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		Dim table As TableName = CType(Tokens.Item(1), TableName)
		Dim columnList As ColumnList = CType(Tokens.Item(3), ColumnList)
		' Index 3 is the column list inside the parentheses and index 5 the where clause after
		' them.
		Dim where As WhereClause = CType(Tokens.Item(5), WhereClause)

		Return New Source(CType(Tokens.Item(0), Materialize), table, columnList, where)
	End Function


	Protected Overrides Function CreateRule_Source2(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Source taken from a query or union instead of a named table; the materialize marker
		' still sits at index 0.
		Dim item As UnionStatement = CType(Tokens.Item(1), UnionStatement)

		Return New Source(CType(Tokens.Item(0), Materialize), item)
	End Function

	Protected Overrides Function CreateRule_Optionalfrom(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The optional FROM keyword yields Nothing whether or not it is present, so it never
		' affects the built tree.
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Optionalfrom_From(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Withstm_With(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Returns the WithList built by the list rules, dropping the WITH keyword.
		Return Tokens.Item(1)
	End Function

	Protected Overrides Function CreateRule_Withstm(Tokens As IEnumerable(Of Token), config As Config) As Object
		' A missing WITH prefix yields an empty WithList rather than Nothing, which lets the CRONO
		' rules below test Nodes.Count without a null check.
		Return New WithList
	End Function

	Protected Overrides Function CreateRule_Withlist(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return ScriptNodeList(Of WithItem).Nuevo(Tokens)
	End Function

	Protected Overrides Function CreateRule_Withlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New WithList(CType(Tokens.Item(0), WithItem))
	End Function

	Protected Overrides Function CreateRule_Withitem_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Common-table form: materialize marker at 0, table name at 1, and the query at 4, inside
		' the parentheses.
		Return New WithItem(CType(Tokens.Item(0), Materialize), Tokens.Item(Of TableName)(1), CType(Tokens.Item(4), UnionStatement))
	End Function

	Protected Overrides Function CreateRule_Withitem_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Second WITH item form, which holds only a variable assignment list read from index 1.
		Return New WithItem(CType(Tokens.Item(1), VariableAssignmentList))
	End Function

	Protected Overrides Function CreateRule_Restriction_All(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return "ALL"
	End Function

	Protected Overrides Function CreateRule_Restriction_Distinct(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return "DISTINCT"
	End Function

	Protected Overrides Function CreateRule_Restriction(Tokens As IEnumerable(Of Token), config As Config) As Object
		' No ALL or DISTINCT restriction is written, so the rule yields an empty string instead of
		' Nothing.
		Return String.Empty
	End Function

	Protected Overrides Function CreateRule_Distinct(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return String.Empty
	End Function

	Protected Overrides Function CreateRule_Distinct_Distinct(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return "DISTINCT"
	End Function

	Protected Overrides Function CreateRule_Variablename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New VariableName(Tokens.GetString(0))
	End Function

	Protected Overrides Function CreateRule_Declarestm_Declare(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New DeclareVariable(CType(Tokens.Item(1), VariableDeclarationList))
	End Function

	Protected Overrides Function CreateRule_Variabledeclaration(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New VariableDeclaration(CType(Tokens.Item(0), VariableName), CType(Tokens.Item(1), DataType))
	End Function

	Protected Overrides Function CreateRule_Variabledeclaration_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Declaration with an initial value: index 2 is the equals sign, so the expression is read
		' from index 3.
		Return New VariableDeclaration(CType(Tokens.Item(0), VariableName), CType(Tokens.Item(1), DataType), CType(Tokens.Item(3), Expression))
	End Function

	Protected Overrides Function CreateRule_Variabledeclarationlist(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New VariableDeclarationList(CType(Tokens.Item(0), VariableDeclaration))
	End Function

	Protected Overrides Function CreateRule_Variabledeclarationlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Left-recursive list rule: ScriptNodeList.Nuevo combines the list built so far with the
		' next declaration.
		Return ScriptNodeList(Of VariableDeclaration).Nuevo(Tokens)
	End Function

	Protected Overrides Function CreateRule_Variableassignment_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The right-hand side is read as any ScriptNode and converted with ToExpression, so value
		' nodes that are not already expressions can be assigned.
		Dim e As Expression = Tokens.Item(Of ScriptNode)(2).ToExpression
		Return New VariableAssignment(Tokens.Item(Of VariableName)(0), e)
	End Function

	Protected Overrides Function CreateRule_Expressionorrows(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The rules that read <ExpressionOrRows> (IN, expression_list, braces) take an ExpressionList.
		Return Tokens.SingleItem(Of ExpressionList)
	End Function

	Protected Overrides Function CreateRule_Expressionorrows2(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Second alternative of <ExpressionOrRows>: the single child is returned as a RowsValue
		' instead of an ExpressionList.
		Return Tokens.SingleItem(Of RowsValue)
	End Function

	Protected Overrides Function CreateRule_Variableassignmentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New VariableAssignmentList(CType(Tokens.Item(0), VariableAssignment))
	End Function

	Protected Overrides Function CreateRule_Variableassignmentlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Unlike the Nuevo-based lists, this extends the list in place and returns the same
		' instance; for "a = 1, b = 2, c = 3" the first reduction creates [a = 1], the next adds b
		' = 2 to that object, and the last adds c = 3.
		Dim list As VariableAssignmentList = Tokens.FirstItem(Of VariableAssignmentList)
		list.Items.Add(Tokens.LastItem(Of VariableAssignment))
		Return list
	End Function

	Protected Overrides Function CreateRule_Setstm_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New SetVariable(CType(Tokens.Item(1), VariableAssignment))
	End Function

	Protected Overrides Function CreateRule_Setstm_Set2(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The word after the variable name, index 2, is passed on as text through CStr.
		Return New SetVariableOnOff(CType(Tokens.Item(1), VariableName), CStr(Tokens.Item(2)))
	End Function

	Protected Overrides Function CreateRule_Executestm(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Plain call with no result variable, so the target variable is Nothing; index 0 is the
		' EXEC or EXECUTE word.
		Return New ExecuteStm(Nothing, CType(Tokens.Item(1), ProcedureName), CType(Tokens.Item(2), ExecuteParamList))
	End Function

	Protected Overrides Function CreateRule_Executestm_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Form that stores the procedure result: variable at 1, equals sign at 2, procedure at 3,
		' parameters at 4.
		Return New ExecuteStm(CType(Tokens.Item(1), VariableName), CType(Tokens.Item(3), ProcedureName), CType(Tokens.Item(4), ExecuteParamList))
	End Function

	Protected Overrides Function CreateRule_Executeword_Exec(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return "EXEC"
	End Function

	Protected Overrides Function CreateRule_Executeword_Execute(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return "EXECUTE"
	End Function

	Protected Overrides Function CreateRule_Execparams(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New ExecuteParamList(CType(Tokens.Item(0), ExecParam))
	End Function

	Protected Overrides Function CreateRule_Execparams_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return ScriptNodeList(Of ExecParam).Nuevo(Tokens)
	End Function

	Protected Overrides Function CreateRule_Execparams2(Tokens As IEnumerable(Of Token), config As Config) As Object
		' An empty parameter list is an empty ExecuteParamList, not Nothing.
		Return New ExecuteParamList
	End Function

	Protected Overrides Function CreateRule_Execparam(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Positional parameter, so no parameter name is given.
		Return New ExecParam(Nothing, CType(Tokens.Item(0), ExpressionUnary))
	End Function

	Protected Overrides Function CreateRule_Execparam_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New ExecParam(CType(Tokens.Item(0), VariableName), CType(Tokens.Item(2), ExpressionUnary))
	End Function

	Protected Overrides Function CreateRule_Deletestm_Delete_From(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Plain DELETE FROM: table with optional alias at index 2 and where clause at 3.
		Return New DeleteStatement(CType(Tokens.Item(2), TableIdentifierAsAlias), CType(Tokens.Item(3), WhereClause))
	End Function

	Protected Overrides Function CreateRule_Deletestm_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The other DELETE form becomes an ETL statement of type Delete built from typed parts
		' rather than positions.
		Return New EtlStatement(EtlType.Delete, Tokens.GetItem(Of TableName), Tokens.GetItem(Of EtlOptionsClause), Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source))
	End Function

	Protected Overrides Function CreateRule_Updatestm_Update_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The WITH prefix at index 0 is attached through the initializer even when it holds no
		' items.
		Return New UpdateStatement(CType(Tokens.Item(2), TableName), CType(Tokens.Item(4), ColumnAsignmentList), CType(Tokens.Item(5), WhereClause)) With
					{.WithStm = CType(Tokens.Item(0), WithList)}
	End Function

	Protected Overrides Function CreateRule_Updatestm_Update(Tokens As IEnumerable(Of Token), config As Config) As Object
		Dim withStm As WithList = CType(Tokens.Item(0), WithList)
		' A WITH prefix is allowed by the grammar here, so it is rejected now, as soon as it holds
		' any item.
		If withStm.Nodes.Count <> 0 Then Throw New QueryException("La sentencia CRONO UPDATE no admite la cláusula WITH.", Nothing)
		Return New UpdateStm(EtlType.Update, Tokens.GetItem(Of TableName), Tokens.GetItem(Of EtlOptionsClause), Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source))
	End Function


	Protected Overrides Function CreateRule_Updatestm_Updateall(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Same shape as the UPDATE rule above, with type UpdateAll, but this rule does not check
		' the WITH prefix.
		Return New UpdateStm(EtlType.UpdateAll, Tokens.GetItem(Of TableName), Tokens.GetItem(Of EtlOptionsClause), Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source))
	End Function


	Protected Overrides Function CreateRule_Updatestm_Updatehistory(Tokens As IEnumerable(Of Token), config As Config) As Object
		' UPDATE HISTORY produces a MergeEtlStm, not an UpdateStm, using the same EtlType that the
		' HISTORY merge type returns.
		Return New MergeEtlStm(EtlType.UpdateHistory, Tokens.GetItem(Of TableName), Tokens.GetItem(Of EtlOptionsClause), Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source))
	End Function


	Protected Overrides Function CreateRule_Insertstm_Insert_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The boolean at index 2 picks the insert kind: True gives InsertOnly, False gives Insert.
		Dim insertType As EtlType = If(CBool(Tokens.Item(2)), EtlType.InsertOnly, EtlType.Insert)
		Return New InsertStatement(insertType, CType(Tokens.Item(4), TableName), CType(Tokens.Item(6), ColumnNameList), CType(Tokens.Item(8), InsertValues)) With
				{.WithList = CType(Tokens.Item(0), WithList)}
	End Function


	Protected Overrides Function CreateRule_Insertstm_Insert(Tokens As IEnumerable(Of Token), config As Config) As Object
		Dim withStm As WithList = CType(Tokens.Item(0), WithList)
		' Rejects a WITH prefix with any item, as the CRONO UPDATE and MERGE rules do.
		If withStm.Nodes.Count <> 0 Then Throw New QueryException("La sentencia CRONO INSERT no admite la cláusula WITH.", Nothing)
		Dim insertOnly As Boolean = Tokens.Item(Of Boolean)(2)
		' The options clause is built here rather than read from Tokens, with AddAlter and
		' AddAudit both off.
		Dim options As New EtlOptionsClause With {.AddAlter = False, .AddAudit = False}
		Return New InsertAllStm(Tokens.GetItem(Of TableName), options, Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source), insertOnly)
	End Function

	Protected Overrides Function CreateRule_Insertvalues(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Inserted rows come from a query or union.
		Return New InsertValues(CType(Tokens.Item(0), UnionStatement))
	End Function

	Protected Overrides Function CreateRule_Insertvalues_Values_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Literal VALUES list, read from index 2 inside the parentheses.
		Return New InsertValues(CType(Tokens.Item(2), ExpressionList))
	End Function

	Protected Overrides Function CreateRule_Mergestm_Merge_Using_On(Tokens As IEnumerable(Of Token), config As Config) As Object

		' Standard MERGE: each WHEN part is fetched by type, and a missing part comes from rules
		' below that return Nothing; the WITH prefix at 0 is attached afterwards.
		Return New MergeStm(Tokens.GetItem(Of TableIdentifierAsAlias), Tokens.GetItem(Of QueryTable), Tokens.GetItem(Of PredicateList), Tokens.GetItem(Of WhenMatched), Tokens.GetItem(Of WhenNotMatched), Tokens.GetItem(Of WhenNotMatchedBySource)) With
				{.WithStm = CType(Tokens.Item(0), WithList)}
	End Function

	Protected Overrides Function CreateRule_Tableasalias(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Table without an alias; the only child is the table name.
		Return New TableIdentifierAsAlias(CType(Tokens.SingleItem, TableName))
	End Function

	Protected Overrides Function CreateRule_Tableasalias_As(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New TableIdentifierAsAlias(CType(Tokens.Item(0), TableName), CType(Tokens.Item(2), TableAliasName))
	End Function

	Protected Overrides Function CreateRule_Mergestm_Merge(Tokens As IEnumerable(Of Token), config As Config) As Object
		Dim wiStm As WithList = CType(Tokens.Item(0), WithList)
		If wiStm.Nodes.Count <> 0 Then Throw New QueryException("La sentencia CRONO MERGE no admite la cláusula WITH.", Nothing)
		' The merge type rule yields Undefined when no type word is written, so a bare CRONO MERGE
		' falls back to Upsert.
		Dim mergeType As EtlType = Tokens.GetItem(Of EtlType)()
		If mergeType = EtlType.Undefined Then mergeType = EtlType.Upsert
		Return New MergeEtlStm(mergeType, Tokens.GetItem(Of TableName), Tokens.GetItem(Of EtlOptionsClause), Tokens.GetItem(Of DeclareList), Tokens.GetItem(Of Source))

	End Function

	Protected Overrides Function CreateRule_Mergetype_Clone(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return EtlType.Clone
	End Function

	Protected Overrides Function CreateRule_Mergetype(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Empty merge type, the signal that CreateRule_Mergestm_Merge replaces with Upsert.
		Return EtlType.Undefined
	End Function

	Protected Overrides Function CreateRule_Mergetype_History(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return EtlType.UpdateHistory
	End Function

	Protected Overrides Function CreateRule_Mergetype_Soft_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return EtlType.MergeSoftDelete
	End Function

	Protected Overrides Function CreateRule_Mergetype_Upsert(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return EtlType.Upsert
	End Function

	Protected Overrides Function CreateRule_Mergetype_All(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The ALL type word maps to UpsertAll.
		Return EtlType.UpsertAll
	End Function

	Protected Overrides Function CreateRule_Mergetype_Incremental(Tokens As IEnumerable(Of Token), config As Config) As Object
		' The INCREMENTAL type word maps to EtlType.Insert, which has no merge-specific value of
		' its own.
		Return EtlType.Insert
	End Function

	Protected Overrides Function CreateRule_Mergetype_Update(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return EtlType.Update
	End Function

	Protected Overrides Function CreateRule_Whenmatched_Whenmatched_Then_Update_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Index 1 is the optional extra condition, a WhenMatchedAnd or Nothing, and index 5 the
		' assignment list after UPDATE SET.
		Return New WhenMatched(CType(Tokens.Item(1), WhenMatchedAnd), CType(Tokens.Item(5), ColumnAsignmentList))
	End Function

	Protected Overrides Function CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Column list at index 3 and values at 7, each inside its own parentheses.
		Return New WhenNotMatched(CType(Tokens.Item(3), ColumnNameList), CType(Tokens.Item(7), ExpressionList))
	End Function

	Protected Overrides Function CreateRule_Whennotmatchedbysourceaction_Update_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
		' UPDATE SET action: the assignment list at index 2 follows the UPDATE and SET keywords.
		Return New WhenNotMatchedBySourceAction(CType(Tokens.Item(2), ColumnAsignmentList))
	End Function

	Protected Overrides Function CreateRule_Whenmatched(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Whenmatchedand_And(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return New WhenMatchedAnd(CType(Tokens.Item(1), PredicateList))
	End Function

	Protected Overrides Function CreateRule_Whenmatchedand(Tokens As IEnumerable(Of Token), config As Config) As Object
		' No extra AND condition, so WhenMatched and WhenNotMatchedBySource get Nothing for it.
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Whennotmatched(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(Tokens As IEnumerable(Of Token), config As Config) As Object
		' Condition at index 1 and action at index 3, after the THEN keyword.
		Return New WhenNotMatchedBySource(CType(Tokens.Item(1), WhenMatchedAnd), CType(Tokens.Item(3), WhenNotMatchedBySourceAction))
	End Function

	Protected Overrides Function CreateRule_Whennotmatchedbysource(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return Nothing
	End Function

	Protected Overrides Function CreateRule_Whennotmatchedbysourceaction_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
		' DELETE action, built with the parameterless constructor and carrying no assignments.
		Return New WhenNotMatchedBySourceAction
	End Function

	Protected Overrides Function CreateRule_As_As(Tokens As IEnumerable(Of Token), config As Config) As Object
		Return "AS"
	End Function

	Protected Overrides Function CreateRule_As_Is(Tokens As IEnumerable(Of Token), config As Config) As Object
		' This alternative yields "IS" instead of "AS".
		Return "IS"
	End Function

End Class
