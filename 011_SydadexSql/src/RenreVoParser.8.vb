' Builds the parse tree for a script grammar: each override receives the values already produced
' for one rule's right-hand side and returns the object that stands for that rule, which later
' reaches outer rules as one of their own token values. Most overrides either wrap positional
' values in a node constructor, pass one value through unchanged, or return a constant marker
' (Nothing, True/False, an enum value or a fixed string) for an empty or keyword-only alternative.
' The markers matter because the constructors further up accept them as-is, so an empty
' alternative's Nothing becomes an absent part of the node. Comma-separated lists grow left to
' right: one rule creates the list from its first element and the comma rules extend it.
Imports Sydadex.Sql.GoldParser


Partial Friend Class RenreVoParser
   Inherits TemplateParser


         ''' <summary>
         ''' Passes the first value through unchanged, so a literal keeps whatever node its own rule
         ''' already built.
         ''' </summary>
         Protected Overrides Function CreateRule_Genericliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(0)
   End Function 'CreateRule_Genericliteral


         ''' <summary>
         ''' Positions follow the reduced sequence: the type name is at index 0 and the assignment
         ''' list at index 2, so index 1 and index 3 are skipped. If the optional assignment list
         ''' was empty, index 2 holds Nothing and the object gets no assignments.
         ''' </summary>
         Protected Overrides Function CreateRule_Object_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New GenericObjectValue(Tokens.Item(Of ObjectTypeName)(0), CType(Tokens.Item(2), AssignmentList))
   End Function 'CreateRule_Object_Lparen_Rparen


         ''' <summary>
         ''' A single-symbol alternative, so its only value is returned unchanged.
         ''' </summary>
         Protected Overrides Function CreateRule_Object(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem()
   End Function 'CreateRule_Object


         ''' <summary>
         ''' Uses a fixed type name instead of one read from the input, so a dictionary becomes the
         ''' same GenericObjectValue as any other declared object and differs only by that name. The
         ''' assignment list is again taken from index 2.
         ''' </summary>
         Protected Overrides Function CreateRule_Dictionary_Dictionary_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New GenericObjectValue(New ObjectTypeName("DICTIONARY"), CType(Tokens.Item(2), AssignmentList))
   End Function 'CreateRule_Dictionary_Dictionary_Lparen_Rparen


         ''' <summary>
         ''' The present form of the optional assignment list returns its one value.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionalassigmentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem()
   End Function 'CreateRule_Optionalassigmentlist


         ''' <summary>
         ''' The empty form returns Nothing, which the object and dictionary rules above pass on as
         ''' their assignment list.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionalassigmentlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Optionalassigmentlist2


         ''' <summary>
         ''' Here the type name comes from the token's raw data cast to String, not from a value
         ''' built by an inner rule.
         ''' </summary>
         Protected Overrides Function CreateRule_Objecttype_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ObjectTypeName(CType(Tokens.Data(), String))
   End Function 'CreateRule_Objecttype_Identifier


         ''' <summary>
         ''' Here the name is the first value typed as String, such as the keyword text the
         ''' reserved-type rules below return, so reserved words and plain identifiers end up as the
         ''' same ObjectTypeName.
         ''' </summary>
         Protected Overrides Function CreateRule_Objecttype(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ObjectTypeName(Tokens.FirstItem(Of String)())
   End Function 'CreateRule_Objecttype


         ''' <summary>
         ''' Returns the keyword's raw data, so the object-type rule receives it as a string.
         ''' </summary>
         Protected Overrides Function CreateRule_Reservedtypes_Snowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Data()
   End Function 'CreateRule_Reservedtypes_Snowflake


         Protected Overrides Function CreateRule_Reservedtypes_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Data()
   End Function 'CreateRule_Reservedtypes_Database


         Protected Overrides Function CreateRule_Reservedtypes_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Data()
   End Function 'CreateRule_Reservedtypes_Table


         ''' <summary>
         ''' Each information-type alternative maps its keyword to one InformationType value and
         ''' ignores the tokens.
         ''' </summary>
         Protected Overrides Function CreateRule_Informationtype_Columns(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return InformationType.Columns
   End Function 'CreateRule_Informationtype_Columns


         Protected Overrides Function CreateRule_Informationtype_Tables(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return InformationType.Tables
   End Function 'CreateRule_Informationtype_Tables


         ''' <summary>
         ''' The information kind is at index 0 and the files identifier at index 3; indexes 1 and 2
         ''' are not read.
         ''' </summary>
         Protected Overrides Function CreateRule_Selectinformation_Information_In(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New SelectInformation(CType(Tokens.Item(0), InformationType), CType(Tokens.Item(3), FilesId))
   End Function 'CreateRule_Selectinformation_Information_In


         Protected Overrides Function CreateRule_Informationtype_Routines(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return InformationType.Routines
   End Function 'CreateRule_Informationtype_Routines


         Protected Overrides Function CreateRule_Informationtype_Statements(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return InformationType.Statements
   End Function 'CreateRule_Informationtype_Statements


         ''' <summary>
         ''' The present join list is passed through as built.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionaljoinlist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(0)
   End Function 'CreateRule_Optionaljoinlist


         ''' <summary>
         ''' Unlike most empty alternatives, this one returns a new empty QueryJoinList instead of
         ''' Nothing, so whatever consumes the join list receives a list with no items.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionaljoinlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New QueryJoinList
   End Function 'CreateRule_Optionaljoinlist2


         ''' <summary>
         ''' Both the empty and the written form yield the same comma string, so callers cannot tell
         ''' from the value whether a comma was present.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionalcomma(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ","
   End Function 'CreateRule_Optionalcomma


         Protected Overrides Function CreateRule_Optionalcomma_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ","
   End Function 'CreateRule_Optionalcomma_Comma


         ''' <summary>
         ''' Index 0 is converted with CStr and becomes the first argument, followed by the table
         ''' name, columns clause and filter at indexes 1 to 3. A missing filter arrives as the
         ''' Nothing returned by the empty filter rule.
         ''' </summary>
         Protected Overrides Function CreateRule_Selecttable(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New SelectTable(CStr(Tokens.Item(0)), CType(Tokens.Item(1), TableName), CType(Tokens.Item(2), ColumnsClause), CType(Tokens.Item(3), TableFilter))
   End Function 'CreateRule_Selecttable


         ''' <summary>
         ''' No filter written: Nothing, taken by the table-selection rule as its absent filter.
         ''' </summary>
         Protected Overrides Function CreateRule_Tablefilter(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Tablefilter


         ''' <summary>
         ''' The predicate list sits at index 2, after the keyword and the opening parenthesis.
         ''' </summary>
         Protected Overrides Function CreateRule_Tablefilter_Filter_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New TableFilter(CType(Tokens.Item(2), PredicateList))
   End Function 'CreateRule_Tablefilter_Filter_Lparen_Rparen


         ''' <summary>
         ''' No column clause written: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Tablecolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Tablecolumns


         ''' <summary>
         ''' Index 0 holds the Boolean from the optional-add rules below and index 3 the columns
         ''' clause; indexes 1 and 2 are not read.
         ''' </summary>
         Protected Overrides Function CreateRule_Tablecolumns_Columns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
      Dim columns As ColumnsClause = Tokens.Item(Of ColumnsClause)(3)
      Return New TableColumns(Tokens.Item(Of Boolean)(0), columns)
   End Function 'CreateRule_Tablecolumns_Columns_Lparen_Rparen


         ''' <summary>
         ''' True when the add keyword is written; the empty alternative below gives False, and that
         ''' flag is what the table-columns rule reads at index 0.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionaladd_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_Optionaladd_Add


         Protected Overrides Function CreateRule_Optionaladd(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return False
   End Function 'CreateRule_Optionaladd


         ''' <summary>
         ''' No field list: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Tablenamefields(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Tablenamefields


         ''' <summary>
         ''' Returns the value between the parentheses at index 1, without wrapping it.
         ''' </summary>
         Protected Overrides Function CreateRule_Tablenamefields_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(1)
   End Function 'CreateRule_Tablenamefields_Lparen_Rparen


         ''' <summary>
         ''' Table and view alternatives reduce to fixed upper-case strings, whatever spelling the
         ''' source uses.
         ''' </summary>
         Protected Overrides Function CreateRule_Tabletype_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return "TABLE"
   End Function 'CreateRule_Tabletype_Table


         Protected Overrides Function CreateRule_Tabletype_View(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return "VIEW"
   End Function 'CreateRule_Tabletype_View


         ''' <summary>
         ''' No on-delete clause: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Ondelete(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Ondelete


         ''' <summary>
         ''' The option is the last value, so the keywords before it are ignored and the
         ''' OnDeleteOption built by the option rules below is returned as-is.
         ''' </summary>
         Protected Overrides Function CreateRule_Ondelete_On_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.LastItem()
   End Function 'CreateRule_Ondelete_On_Delete


         ''' <summary>
         ''' Each option alternative wraps one OnDeleteOptions value in a new OnDeleteOption and
         ''' ignores the tokens.
         ''' </summary>
         Protected Overrides Function CreateRule_Ondeleteoption_Cascade(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New OnDeleteOption(OnDeleteOptions.Cascade)
   End Function 'CreateRule_Ondeleteoption_Cascade


         Protected Overrides Function CreateRule_Ondeleteoption_Set_Default(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New OnDeleteOption(OnDeleteOptions.SetDefault)
   End Function 'CreateRule_Ondeleteoption_Set_Default


         Protected Overrides Function CreateRule_Ondeleteoption_Set_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New OnDeleteOption(OnDeleteOptions.SetNull)
   End Function 'CreateRule_Ondeleteoption_Set_Null


         Protected Overrides Function CreateRule_Ondeleteoption_Noaction(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New OnDeleteOption(OnDeleteOptions.NoAction)
   End Function 'CreateRule_Ondeleteoption_Noaction


         ''' <summary>
         ''' No tag written: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Tag(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Tag


         ''' <summary>
         ''' The assignment list between the double angle brackets is at index 1.
         ''' </summary>
         Protected Overrides Function CreateRule_Tag_Ltlt_Gtgt(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New Tag(CType(Tokens.Item(1), AssignmentList))
   End Function 'CreateRule_Tag_Ltlt_Gtgt


         ''' <summary>
         ''' The tag is at index 0 and the statement at index 1.
         ''' </summary>
         Protected Overrides Function CreateRule_Taggedsqlstm(Tokens As IEnumerable(Of Token), config As Config) As Object
      Dim result As SqlStm = CType(Tokens.Item(1), SqlStm)
      ' The statement may be Nothing, and assigning the tag would then fail. The tag itself may
      ' also be Nothing when no tag was written, which leaves the statement's Tag property set to
      ' Nothing.
      If (Not (result Is Nothing)) Then
         result.Tag = CType(Tokens.Item(0), Tag)
      End If
      Return result
   End Function 'CreateRule_Taggedsqlstm


         ''' <summary>
         ''' Table name at index 1, partition clause at index 2 and source at index 4; index 3 is
         ''' not read.
         ''' </summary>
         Protected Overrides Function CreateRule_Comparestm_Compare(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New Compare(CType(Tokens.Item(1), TableName), CType(Tokens.Item(2), PartitionClause), CType(Tokens.Item(4), Source))
   End Function 'CreateRule_Comparestm_Compare


         ''' <summary>
         ''' The join type is unboxed with DirectCast to Nullable(Of CombineJoinType): a boxed
         ''' CombineJoinType gives a value, and the Nothing from the empty combine-options rule
         ''' gives a nullable without a value. Indexes 1 to 5 are the by-list, join type, with-list,
         ''' column list and where clause, and any of them can be Nothing when their optional rules
         ''' were empty.
         ''' </summary>
         Protected Overrides Function CreateRule_Combinestm_Combine(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New CombineStm(CType(Tokens.Item(1), ColumnNameList), DirectCast(Tokens.Item(2), Nullable(Of CombineJoinType)), CType(Tokens.Item(3), WithList), CType(Tokens.Item(4), ColumnList), CType(Tokens.Item(5), WhereClause))
   End Function 'CreateRule_Combinestm_Combine


         ''' <summary>
         ''' No by-clause: Nothing, passed to CombineStm as its column-name list.
         ''' </summary>
         Protected Overrides Function CreateRule_Combineby(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Combineby


         ''' <summary>
         ''' The column-name list follows the keyword at index 1.
         ''' </summary>
         Protected Overrides Function CreateRule_Combineby_By(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(Of ColumnNameList)(1)
   End Function 'CreateRule_Combineby_By


         Protected Overrides Function CreateRule_Calculatecombine(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Calculatecombine


         ''' <summary>
         ''' The calculate list is returned unwrapped from index 1.
         ''' </summary>
         Protected Overrides Function CreateRule_Calculatecombine_Calculate(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(1)
   End Function 'CreateRule_Calculatecombine_Calculate


         ''' <summary>
         ''' Each join-type alternative returns a bare CombineJoinType value; it is boxed here and
         ''' unboxed again by the combine rule.
         ''' </summary>
         Protected Overrides Function CreateRule_Combineoptionjointype_Full_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return CombineJoinType.FullJoin
   End Function 'CreateRule_Combineoptionjointype_Full_Join


         Protected Overrides Function CreateRule_Combineoptionjointype_Inner_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return CombineJoinType.InnerJoin
   End Function 'CreateRule_Combineoptionjointype_Inner_Join


         Protected Overrides Function CreateRule_Combineoptionjointype_Left_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return CombineJoinType.LeftJoin
   End Function 'CreateRule_Combineoptionjointype_Left_Join


         Protected Overrides Function CreateRule_Combineoptionjointype_Union_All(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return CombineJoinType.UnionAll
   End Function 'CreateRule_Combineoptionjointype_Union_All


         ''' <summary>
         ''' No combine options: Nothing, which the combine rule turns into a nullable without a
         ''' value.
         ''' </summary>
         Protected Overrides Function CreateRule_Combineoptions(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Combineoptions


         ''' <summary>
         ''' The join type is taken with GetItem(Of CombineJoinType) rather than by position.
         ''' </summary>
         Protected Overrides Function CreateRule_Combineoptions_With(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.GetItem(Of CombineJoinType)()
   End Function 'CreateRule_Combineoptions_With


         ''' <summary>
         ''' No materialize clause: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Materialize(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Materialize


         ''' <summary>
         ''' The last value is cast to TableName, so the target table must be the final symbol of
         ''' the rule.
         ''' </summary>
         Protected Overrides Function CreateRule_Materialize_Materialize(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New Materialize(CType(Tokens.LastItem(), TableName))
   End Function 'CreateRule_Materialize_Materialize


         ''' <summary>
         ''' The optional into-clause yields its last value unwrapped, or Nothing in the empty
         ''' alternative below.
         ''' </summary>
         Protected Overrides Function CreateRule_Materializeinto_Into(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.LastItem()
   End Function 'CreateRule_Materializeinto_Into


         Protected Overrides Function CreateRule_Materializeinto(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Materializeinto


         ''' <summary>
         ''' Index 0 goes through CBool, which turns Nothing into False. Index 1 is the expression,
         ''' index 2 the bundle and index 3 the tag, and the last two may be Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Columnproperties(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ColumnProperties(CBool(Tokens.Item(0)), CType(Tokens.Item(1), Expression), CType(Tokens.Item(2), Bundle), CType(Tokens.Item(3), Tag))
   End Function 'CreateRule_Columnproperties


         Protected Overrides Function CreateRule_Defaultcombinevalue(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Defaultcombinevalue


         ''' <summary>
         ''' The default value is returned unwrapped from index 1; the empty alternative gives
         ''' Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Defaultcombinevalue_Defaultminusvalue(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(1)
   End Function 'CreateRule_Defaultcombinevalue_Defaultminusvalue


         ''' <summary>
         ''' Same layout as the full column properties, but bundle and tag are always Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Simplecolumnproperties(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ColumnProperties(CBool(Tokens.Item(0)), CType(Tokens.Item(1), Expression), Nothing, Nothing)
   End Function 'CreateRule_Simplecolumnproperties


         ''' <summary>
         ''' False when the no-merge marker is absent and True when it is written.
         ''' </summary>
         Protected Overrides Function CreateRule_Nomerge(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return False
   End Function 'CreateRule_Nomerge


         Protected Overrides Function CreateRule_Nomerge_Nominusmerge(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_Nomerge_Nominusmerge


         ''' <summary>
         ''' The single-element form starts a new ListValue from the last (only) ScriptNode.
         ''' </summary>
         Protected Overrides Function CreateRule_Stringlist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ListValue(Tokens.LastItem(Of ScriptNode)())
   End Function 'CreateRule_Stringlist


         ''' <summary>
         ''' Left-recursive: the list built so far is the first value and the new element the last,
         ''' and the same ListValue instance is extended and returned. For "a, b, c", the rule above
         ''' builds [a], this rule then adds b to give [a, b], and a second call adds c to give [a,
         ''' b, c].
         ''' </summary>
         Protected Overrides Function CreateRule_Stringlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
      Dim item As ScriptNode = Tokens.LastItem(Of ScriptNode)()
      Dim result As ListValue = Tokens.FirstItem(Of ListValue)()
      result.Items.Add(item)

      Return result
   End Function 'CreateRule_Stringlist_Comma


         ''' <summary>
         ''' The main keyword gives ProcedureType.Main and the empty alternative
         ''' ProcedureType.Normal.
         ''' </summary>
         Protected Overrides Function CreateRule_Proceduretype_Main(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ProcedureType.Main
   End Function 'CreateRule_Proceduretype_Main


         Protected Overrides Function CreateRule_Proceduretype(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ProcedureType.Normal
   End Function 'CreateRule_Proceduretype


         ''' <summary>
         ''' False when the all keyword is absent and True when it is written.
         ''' </summary>
         Protected Overrides Function CreateRule_All(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return False
   End Function 'CreateRule_All


         Protected Overrides Function CreateRule_All_All(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_All_All


         ''' <summary>
         ''' No snowflake check: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Checksnowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Checksnowflake


         ''' <summary>
         ''' The options object built by the limit rule is taken with GetItem and wrapped. When the
         ''' limit is absent, that rule returns Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Checksnowflake_Check_Snowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New Checksnowflake(Tokens.GetItem(Of ChecksnowflakeOptions)())
   End Function 'CreateRule_Checksnowflake_Check_Snowflake


         ''' <summary>
         ''' No when-clause: Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Whenpredicate(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Whenpredicate


         ''' <summary>
         ''' Returns the predicate taken with GetItem(Of Predicate), unwrapped.
         ''' </summary>
         Protected Overrides Function CreateRule_Whenpredicate_When(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.GetItem(Of Predicate)()
   End Function 'CreateRule_Whenpredicate_When


         ''' <summary>
         ''' The integer limit is read at index 2 with GetInteger, and the optional predicate is
         ''' taken by type, so it may be the Nothing from the empty when-rule.
         ''' </summary>
         Protected Overrides Function CreateRule_Checksnowflakelimit_Limit_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ChecksnowflakeOptions(Tokens.GetInteger(2), Tokens.GetItem(Of Predicate)())
   End Function 'CreateRule_Checksnowflakelimit_Limit_Integerliteral


         Protected Overrides Function CreateRule_Checksnowflakelimit(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Checksnowflakelimit


         ''' <summary>
         ''' The keyword yields the string "OUTER" and the empty alternative yields Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Outer_Outer(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return "OUTER"
   End Function 'CreateRule_Outer_Outer


         Protected Overrides Function CreateRule_Outer(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Outer


         ''' <summary>
         ''' Each subtype keyword maps to one JoinSubType value.
         ''' </summary>
         Protected Overrides Function CreateRule_Joinsubtype_Multi(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return JoinSubType.Multi
   End Function 'CreateRule_Joinsubtype_Multi


         Protected Overrides Function CreateRule_Joinsubtype_Lookup(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return JoinSubType.Lookup
   End Function 'CreateRule_Joinsubtype_Lookup


         Protected Overrides Function CreateRule_Joinsubtype_Filter(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return JoinSubType.Filter
   End Function 'CreateRule_Joinsubtype_Filter


         ''' <summary>
         ''' With no subtype written, the result is Lookup, the same value as the explicit lookup
         ''' keyword.
         ''' </summary>
         Protected Overrides Function CreateRule_Joinsubtype(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return JoinSubType.Lookup
   End Function 'CreateRule_Joinsubtype


         ''' <summary>
         ''' Both the keyword and the empty alternative return True.
         ''' </summary>
         Protected Overrides Function CreateRule_Try_Try(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_Try_Try


         Protected Overrides Function CreateRule_Try(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_Try


         ''' <summary>
         ''' Passes the single expression value through.
         ''' </summary>
         Protected Overrides Function CreateRule_Expressionliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem()
   End Function 'CreateRule_Expressionliteral


         ''' <summary>
         ''' A BinarySum is wrapped in ExpressionUnary instead of being passed through.
         ''' </summary>
         Protected Overrides Function CreateRule_Expressionliteral2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ExpressionUnary(Tokens.SingleItem(Of BinarySum)())
   End Function 'CreateRule_Expressionliteral2


         ''' <summary>
         ''' The single value is typed as RowsValue and returned unwrapped.
         ''' </summary>
         Protected Overrides Function CreateRule_Expressionliteral3(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem(Of RowsValue)()
   End Function 'CreateRule_Expressionliteral3


         ''' <summary>
         ''' The comma form hands every token to ScriptNodeList(Of ColumnAndAlias).Nuevo, while the
         ''' one-element form below constructs the list directly.
         ''' </summary>
         Protected Overrides Function CreateRule_Columnandaliaslist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ScriptNodeList(Of ColumnAndAlias).Nuevo(Tokens)
   End Function 'CreateRule_Columnandaliaslist_Comma


         Protected Overrides Function CreateRule_Columnandaliaslist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ColumnAndAliasList(Tokens.FirstItem(Of ColumnAndAlias)())
   End Function 'CreateRule_Columnandaliaslist


         ''' <summary>
         ''' The first and last values become the column and its alias, and anything between them is
         ''' not read.
         ''' </summary>
         Protected Overrides Function CreateRule_Columnandalias(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ColumnAndAlias(CType(Tokens.FirstItem(), ColumnName), CType(Tokens.LastItem(), ColumnName))
   End Function 'CreateRule_Columnandalias


         ''' <summary>
         ''' Returns the column name when present; the second alternative gives Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionalcolumnname(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem(Of ColumnName)()
   End Function 'CreateRule_Optionalcolumnname


         Protected Overrides Function CreateRule_Optionalcolumnname2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Optionalcolumnname2


         ''' <summary>
         ''' Returns the alias when present; the second alternative gives Nothing.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionaltablealiasname(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem()
   End Function 'CreateRule_Optionaltablealiasname


         Protected Overrides Function CreateRule_Optionaltablealiasname2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Optionaltablealiasname2


         ''' <summary>
         ''' The plain form passes the first value through.
         ''' </summary>
         Protected Overrides Function CreateRule_Executeprocedurename(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.FirstItem()
   End Function 'CreateRule_Executeprocedurename


         ''' <summary>
         ''' The table name at index 1 is wrapped in a ProcedureName, so a load target is
         ''' represented as a procedure name.
         ''' </summary>
         Protected Overrides Function CreateRule_Executeprocedurename_Load(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New ProcedureName(Tokens.Item(Of TableName)(1))
   End Function 'CreateRule_Executeprocedurename_Load


         ''' <summary>
         ''' As with the other lists, the longer form delegates to Nuevo with all tokens, and the
         ''' one-element form below creates a DeclareList from the first value.
         ''' </summary>
         Protected Overrides Function CreateRule_Declarelist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ScriptNodeList(Of DeclareVariable).Nuevo(Tokens)
   End Function 'CreateRule_Declarelist


         Protected Overrides Function CreateRule_Declarelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New DeclareList(CType(Tokens.FirstItem(), DeclareVariable))
   End Function 'CreateRule_Declarelist2


         ''' <summary>
         ''' Returns the declare list when present, or Nothing in the empty form.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionaldeclarelist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.FirstItem()
   End Function 'CreateRule_Optionaldeclarelist


         Protected Overrides Function CreateRule_Optionaldeclarelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Optionaldeclarelist2


         ''' <summary>
         ''' The first form passes its value through, and the second wraps a file literal in a new
         ''' DatabaseName.
         ''' </summary>
         Protected Overrides Function CreateRule_Optionaldatabasename(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem()
   End Function 'CreateRule_Optionaldatabasename


         Protected Overrides Function CreateRule_Optionaldatabasename2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New DatabaseName(Tokens.SingleItem(Of FileLiteralValue)())
   End Function 'CreateRule_Optionaldatabasename2


         Protected Overrides Function CreateRule_Optionaldatabasename3(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Nothing
   End Function 'CreateRule_Optionaldatabasename3


         ''' <summary>
         ''' The object declared after the exclamation mark is the GenericObjectValue at index 1.
         ''' </summary>
         Protected Overrides Function CreateRule_Declareobject_Exclam(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New DeclareObjectStm(Tokens.Item(Of GenericObjectValue)(1))
   End Function 'CreateRule_Declareobject_Exclam


         ''' <summary>
         ''' The initialization and finalization keywords reduce to True.
         ''' </summary>
         Protected Overrides Function CreateRule_Initialization_Initialization(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_Initialization_Initialization


         Protected Overrides Function CreateRule_Finalization_Finalization(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return True
   End Function 'CreateRule_Finalization_Finalization


         ''' <summary>
         ''' Each of these four rules yields one LoggerLocation value, which the logger clause later
         ''' reads at index 1.
         ''' </summary>
         Protected Overrides Function CreateRule_Procedureinit_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return LoggerLocation.ProcedureInitialization
   End Function 'CreateRule_Procedureinit_Procedure


         Protected Overrides Function CreateRule_Procedurefinalizization_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return LoggerLocation.ProcedureFinalization
   End Function 'CreateRule_Procedurefinalizization_Procedure


         Protected Overrides Function CreateRule_Statementinit_Statement(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return LoggerLocation.StatementInitialization
   End Function 'CreateRule_Statementinit_Statement


         Protected Overrides Function CreateRule_Statementfinalizization_Statement(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return LoggerLocation.StatementFinalization
   End Function 'CreateRule_Statementfinalizization_Statement


         ''' <summary>
         ''' Location at index 1 and statement list at index 2, between the begin and end keywords.
         ''' </summary>
         Protected Overrides Function CreateRule_Loggerclause_Begin_End(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New LoggerClause(CType(Tokens.Item(1), LoggerLocation), CType(Tokens.Item(2), StatementList))
   End Function 'CreateRule_Loggerclause_Begin_End


         ''' <summary>
         ''' The single-clause form builds a new LoggerClauseList, and the repeated form delegates
         ''' to Nuevo.
         ''' </summary>
         Protected Overrides Function CreateRule_Loggerclauselist2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return New LoggerClauseList(CType(Tokens.SingleItem(), LoggerClause))
   End Function 'CreateRule_Loggerclauselist2


         Protected Overrides Function CreateRule_Loggerclauselist(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return ScriptNodeList(Of LoggerClause).Nuevo(Tokens)
   End Function 'CreateRule_Loggerclauselist


         ''' <summary>
         ''' All four clause-type alternatives pass their first value through unchanged.
         ''' </summary>
         Protected Overrides Function CreateRule_Clausetype(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(0)
   End Function 'CreateRule_Clausetype


         Protected Overrides Function CreateRule_Clausetype2(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(0)
   End Function 'CreateRule_Clausetype2


         Protected Overrides Function CreateRule_Clausetype3(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(0)
   End Function 'CreateRule_Clausetype3


         Protected Overrides Function CreateRule_Clausetype4(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.Item(0)
   End Function 'CreateRule_Clausetype4


         ''' <summary>
         ''' Alternatives differ in wrapping: an ObjectLineList or a Line is returned as-is, while
         ''' an Assignment becomes an AssigmentLine and an ObjectValue becomes an ObjectLine.
         ''' </summary>
         Protected Overrides Function CreateRule_Line(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem(Of ObjectLineList)()
   End Function 'CreateRule_Line


         Protected Overrides Function CreateRule_Line2(Tokens As IEnumerable(Of Token), config As Config) As Object
      ' Wraps the single Assignment in a new AssigmentLine.
      Return New AssigmentLine(Tokens.SingleItem(Of Assignment)())
   End Function 'CreateRule_Line2


         Protected Overrides Function CreateRule_Line3(Tokens As IEnumerable(Of Token), config As Config) As Object
      ' Wraps the single ObjectValue in a new ObjectLine.
      Return New ObjectLine(Tokens.SingleItem(Of ObjectValue)())
   End Function 'CreateRule_Line3


         Protected Overrides Function CreateRule_Line4(Tokens As IEnumerable(Of Token), config As Config) As Object
      Return Tokens.SingleItem(Of Line)()
   End Function 'CreateRule_Line4


End Class  'RenreVoParser
