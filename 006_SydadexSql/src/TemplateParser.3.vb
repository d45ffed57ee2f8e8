Imports Sydadex.Sql.GoldParser

Partial Friend MustInherit Class TemplateParser
  Inherits Parser

  ''' <summary>
  ''' Each value is the production index that the GOLD engine reports when it reduces a rule, so
  ''' each member must equal the index of the production written beside it in the compiled grammar
  ''' tables. Adding, removing or reordering a production shifts every later index, and the whole
  ''' enum then has to be regenerated. A single stale value sends a reduction to the handling
  ''' written for a different production. The enum is Private and As Integer, so only this class can
  ''' use it, and it compares directly with the integer rule index. Child positions in the comments
  ''' below count from 0, in the order the production is written.
  ''' </summary>
  Private Enum RuleConstants As Integer
    ''' <summary>
    ''' Rules 0 to 2 all have &lt;Inicio&gt; on the left: an ordinary program, or one of two
    ''' deserialize forms. Only the deserialize forms carry tokens of their own around the nested
    ''' symbols.
    ''' </summary>
    Rule_Inicio = 0 '<Inicio> ::= <Programa>
    ''' <summary>
    ''' Crono is at 0, deserialize at 1, toascii at 2, &lt;Deserializable&gt; at 3 and
    ''' &lt;Deserializable2&gt; at 4.
    ''' </summary>
    Rule_Inicio_Crono_deserialize = 1 '<Inicio> ::= Crono deserialize toascii <Deserializable> <Deserializable2>
    ''' <summary>
    ''' The into form adds two children, so everything after into sits two places later than in rule
    ''' 1: &lt;Tablename&gt; at 3, toascii at 4, &lt;Deserializable&gt; at 5 and
    ''' &lt;Deserializable2&gt; at 6. Code that serves both rules cannot share one set of offsets.
    ''' </summary>
    Rule_Inicio_Crono_deserialize_into = 2 '<Inicio> ::= Crono deserialize into <Tablename> toascii <Deserializable> <Deserializable2>
    Rule_Programa = 3 '<Programa> ::= <SqlStms> <Programa2>
    ''' <summary>
    ''' &lt;Programa&gt; and &lt;Programa2&gt; recurse into each other, so statement groups joined
    ''' by Eol also reduce from the last group back to the first.
    ''' </summary>
    Rule_Programa2 = 4 '<Programa2> ::= Eol <Programa>
    Rule_Sqlstms = 5 '<SqlStms> ::= <SqlStm>
    ''' <summary>
    ''' &lt;SqlStms&gt; is right-recursive. For s1 Eol s2 Eol s3, rule 5 reduces once, for s3, and
    ''' then rule 6 reduces for s2 and then for s1. A list built during reduction therefore gets its
    ''' items last to first and must prepend them to keep source order.
    ''' </summary>
    Rule_Sqlstms2 = 6 '<SqlStms> ::= <SqlStm> Eol <SqlStms>
    Rule_Object_Lparen_Rparen = 7 '<Object> ::= Lparen <PropertyAssigmentList> Rparen
    Rule_Object = 8 '<Object> ::= <Value>
    ''' <summary>
    ''' This form is a single quoted '.' terminal with no file location child. A location arrives
    ''' only through rule 10.
    ''' </summary>
    Rule_Deserializable = 9 '<Deserializable> ::= '.'
    Rule_Deserializable2 = 10 '<Deserializable> ::= <FileLocation>
    Rule_Stringvalue_Stringliteral = 11 '<StringValue> ::= StringLiteral
    Rule_Stringvalue_Textliteral = 12 '<StringValue> ::= Textliteral
    Rule_Stringvalue_Interpolatedtextliteral = 13 '<StringValue> ::= InterpolatedTextliteral
    Rule_Textliteralvalue_Textliteral = 14 '<TextLiteralValue> ::= Textliteral
    ''' <summary>
    ''' The same right recursion applies here. 'a','b','c' reduces rule 16 for 'c', then rule 15 for
    ''' 'b' and then for 'a'.
    ''' </summary>
    Rule_Stringlist_Comma = 15 '<StringList> ::= StringLiteral Comma <StringList>
    Rule_Stringlist = 16 '<StringList> ::= StringLiteral
    Rule_Literal_Integerliteral = 17 '<Literal> ::= IntegerLiteral
    Rule_Literal_Hexliteral = 18 '<Literal> ::= HexLiteral
    Rule_Literal_Realliteral = 19 '<Literal> ::= RealLiteral
    ''' <summary>
    ''' A negative number reaches &lt;Literal&gt; in two steps: first rule 28 or 29, then this rule
    ''' with one child. Applying the sign in one of those steps and passing the value through in the
    ''' other keeps it from being applied twice.
    ''' </summary>
    Rule_Literal = 20 '<Literal> ::= <NegativeLiteral>
    Rule_Literal_Dateliteral = 21 '<Literal> ::= DateLiteral
    Rule_Literal_Booleanliteral = 22 '<Literal> ::= BooleanLiteral
    Rule_Literal_File_content = 23 '<Literal> ::= File_Content
    Rule_Literal_Null = 24 '<Literal> ::= Null
    Rule_Literal_Select_all = 25 '<Literal> ::= Select_all
    Rule_Literal_Undefined = 26 '<Literal> ::= Undefined
    Rule_Literal2 = 27 '<Literal> ::= <ExpressionLiteralDefinition>
    ''' <summary>
    ''' Minus and the number are separate children, at 0 and 1. For -5, the literal token read at 1
    ''' is 5, so the sign has to be applied in this reduction.
    ''' </summary>
    Rule_Negativeliteral_Minus_Integerliteral = 28 '<NegativeLiteral> ::= Minus IntegerLiteral
    Rule_Negativeliteral_Minus_Realliteral = 29 '<NegativeLiteral> ::= Minus RealLiteral
    Rule_Expressionliteral = 30 '<ExpressionLiteral> ::= <ExpressionLiteral2>
    Rule_Expressionliteral2 = 31 '<ExpressionLiteral2> ::= <ExpressionLiteral> Plus <ExpressionLiteral3>
    ''' <summary>
    ''' This rule is left-recursive, so in x + 'b' + 'c' the leftmost pair reduces first. Appending
    ''' on each reduction keeps source order here, unlike the right-recursive lists.
    ''' </summary>
    Rule_Expressionliteral_Plus = 32 '<ExpressionLiteral> ::= <ExpressionLiteral> Plus StringLiteral
    Rule_Expressionliteral3 = 33 '<ExpressionLiteral2> ::= <ExpressionLiteral3>
    ''' <summary>
    ''' expression is at 0, Lparen at 1, &lt;ExpressionLiteral&gt; at 2 and Rparen at 3.
    ''' </summary>
    Rule_Expressionliteraldefinition_Expression_Lparen_Rparen = 34 '<ExpressionLiteralDefinition> ::= expression Lparen <ExpressionLiteral> Rparen
    Rule_Expressiondefinition = 35 '<ExpressionDefinition> ::= <Expression>
    Rule_Expressiondefinition2 = 36 '<ExpressionDefinition> ::= <Expression_list>
    Rule_Expressionlistvalue_Expression_list_Lparen_Rparen = 37 '<ExpressionListValue> ::= expression_list Lparen <ExpressionOrRows> Rparen
    Rule_Expressionlistvalue_Lbrace_Rbrace = 38 '<ExpressionListValue> ::= Lbrace <ExpressionOrRows> Rbrace
    Rule_Value_Lparen_Rparen = 39 '<Value> ::= Lparen <ExpressionOrRows> Rparen
    ''' <summary>
    ''' Rules 39 and 40 both start with Lparen, and the parse tables choose between them. Rule 40
    ''' has four children, with &lt;ExpressionLiteralDefinition&gt; at 1 and &lt;Value2&gt; at 2.
    ''' </summary>
    Rule_Value_Lparen_Rparen2 = 40 '<Value> ::= Lparen <ExpressionLiteralDefinition> <Value2> Rparen
    ''' <summary>
    ''' Rules 41 to 44 each have one child, so a value passes through four reductions in a row on
    ''' its way to &lt;Value&gt;. Each of them only hands its child up.
    ''' </summary>
    Rule_Value = 41 '<Value> ::= <Value2>
    Rule_Value2 = 42 '<Value2> ::= <Value3>
    Rule_Value3 = 43 '<Value3> ::= <Value4>
    Rule_Value4 = 44 '<Value4> ::= <SpecialValue>
    Rule_Specialvalue = 45 '<SpecialValue> ::= <Literal>
    Rule_Specialvalue2 = 46 '<SpecialValue> ::= <ExpressionListValue>
    Rule_Specialvalue3 = 47 '<SpecialValue> ::= <Genericliteral>
    Rule_Specialvalue4 = 48 '<SpecialValue> ::= <TextliteralValue>
    ''' <summary>
    ''' Position 0 here is the nonterminal &lt;TypeName&gt;, while rules 50 and 51 start with the
    ''' terminals Object_type and Directory. In all three rules the payload is at 2, between the
    ''' braces.
    ''' </summary>
    Rule_Genericliteral = 49 '<GenericLiteral> ::= <TypeName> Lbrace <Deserializable> Rbrace
    Rule_Genericliteral_Object_type = 50 '<GenericLiteral> ::= Object_type Lbrace <Deserializable> Rbrace
    Rule_Genericliteral_Directory = 51 '<GenericLiteral> ::= Directory Lbrace <FileLocation> Rbrace
    ''' <summary>
    ''' Rules 52 and 53 use parentheses instead of braces, and their payload is also at 2.
    ''' </summary>
    Rule_Genericliteral_Parameter_list_Lparen_Rparen = 52 '<GenericLiteral> ::= Parameter_list Lparen <FileLocation> Rparen
    Rule_Genericliteral_Where_Lparen_Rparen = 53 '<GenericLiteral> ::= Where Lparen <PredicateAdvanced> Rparen
    Rule_Genericliteral2 = 54 '<GenericLiteral> ::= <EmptyableList>
    Rule_Genericliteral3 = 55 '<GenericLiteral> ::= <Listvalue>
    Rule_Genericliteral4 = 56 '<GenericLiteral> ::= <Deserializable>
    Rule_Genericliteral5 = 57 '<GenericLiteral> ::= <FileLocation>
    Rule_Listvalue_Lparen_Rparen = 58 '<ListValue> ::= List Lparen <List> Rparen
    Rule_Emptyablelist = 59 '<EmptyableList> ::= <ObjectType> Lparen <EmptyableList2> Rparen
    ''' <summary>
    ''' An object type written without parentheses reduces here with one child, so code for
    ''' &lt;EmptyableList&gt; cannot assume an argument list exists.
    ''' </summary>
    Rule_Emptyablelist2 = 60 '<EmptyableList> ::= <ObjectType>
    Rule_Objecttype_Identifier = 61 '<ObjectType> ::= Identifier
    Rule_Objecttype = 62 '<ObjectType> ::= <ReservedTypes>
    Rule_Reservedtypes_Snowflake = 63 '<ReservedTypes> ::= Snowflake
    Rule_Reservedtypes_Database = 64 '<ReservedTypes> ::= Database
    Rule_Reservedtypes_Table = 65 '<ReservedTypes> ::= Table
    Rule_List = 66 '<List> ::= <List2>
    Rule_List2 = 67 '<List2> ::= <List3>
    Rule_List3 = 68 '<List3> ::= <LiteralList>
    ''' <summary>
    ''' For (1, 2, 3), rule 70 reduces for 3, then rule 69 for 2 and then for 1.
    ''' </summary>
    Rule_Literallist_Comma = 69 '<LiteralList> ::= <Value> Comma <LiteralList>
    Rule_Literallist = 70 '<LiteralList> ::= <Value>
    Rule_Propertyname_Identifier = 71 '<PropertyName> ::= Identifier
    Rule_Propertyname = 72 '<PropertyName> ::= <ReservedWord>
    Rule_Reservedword_To = 73 '<ReservedWord> ::= To
    Rule_Propertyassigment_Eq = 74 '<PropertyAssigment> ::= <PropertyName> Eq <PropertyValue>
    Rule_Propertyvalue = 75 '<PropertyValue> ::= <PropertyValue2>
    Rule_Propertyvalue2 = 76 '<PropertyValue2> ::= <PropertyValue3>
    Rule_Propertyvalue3 = 77 '<PropertyValue3> ::= <Value>
    Rule_Assigment = 78 '<Assigment> ::= <Assigment2>
    Rule_Assigment2 = 79 '<Assigment2> ::= <Definition>
    ''' <summary>
    ''' This list is right-recursive too, so assignments are reduced from the last one back to the
    ''' first.
    ''' </summary>
    Rule_Propertyassigmentlist_Comma = 80 '<PropertyAssigmentList> ::= <Assigment> Comma <PropertyAssigmentList>
    Rule_Propertyassigmentlist = 81 '<PropertyAssigmentList> ::= <Assigment>
    Rule_Optionalassigmentlist = 82 '<OptionalAssigmentList> ::= <PropertyAssigmentList>
    ''' <summary>
    ''' An empty production still reduces, with zero child tokens. In its parent it still takes up
    ''' its slot, so the parent's child count and offsets are the same whether or not the optional
    ''' part was written. Dictionary() reaches rule 84 with an empty list at position 2, so code for
    ''' rule 84 must accept no assignments.
    ''' </summary>
    Rule_Optionalassigmentlist2 = 83 '<OptionalAssigmentList> ::=
    ''' <summary>
    ''' Dictionary is at 0, Lparen at 1, &lt;OptionalAssigmentList&gt; at 2 and Rparen at 3.
    ''' </summary>
    Rule_Dictionary_Dictionary_Lparen_Rparen = 84 '<Dictionary> ::= Dictionary Lparen <OptionalAssigmentList> Rparen
    ''' <summary>
    ''' This list is right-recursive, so the last assignment is reduced first.
    ''' </summary>
    Rule_Variableassignmentlist_Comma = 85 '<VariableAssignmentList> ::= <VariableAssignment> Comma <VariableAssignmentList>
    Rule_Variableassignmentlist = 86 '<VariableAssignmentList> ::= <VariableAssignment>
    ''' <summary>
    ''' The variable name is at 0, Eq at 1 and the value at 2.
    ''' </summary>
    Rule_Variableassignment_Eq = 87 '<VariableAssignment> ::= <VariableName> Eq <ExpressionDefinition>
    Rule_Expressionorrows = 88 '<ExpressionOrRows> ::= <ExpressionOrRows2>
    Rule_Expressionorrows2 = 89 '<ExpressionOrRows2> ::= <RowList>
    ''' <summary>
    ''' Rules 90 and 91 produce the same nonterminal from a Uri or a File token. Code reading a
    ''' &lt;FileLocation&gt; needs the rule number or the token kind to tell which one was given.
    ''' </summary>
    Rule_Filelocation_Uri = 90 '<FileLocation> ::= Uri
    Rule_Filelocation_File = 91 '<FileLocation> ::= File
    ''' <summary>
    ''' &lt;FileLocationOrString&gt; also accepts a plain StringLiteral, so its value may not be a
    ''' &lt;FileLocation&gt; at all.
    ''' </summary>
    Rule_Filelocationorstring = 92 '<FileLocationOrString> ::= StringLiteral
    Rule_Filelocationorstring2 = 93 '<FileLocationOrString> ::= <FileLocation>
    Rule_Typename_Identifier = 94 '<TypeName> ::= Identifier
    Rule_Typename_Csv = 95 '<TypeName> ::= CSV
    Rule_Type = 96 '<Type> ::= <TypeName>
    ''' <summary>
    ''' The single size argument is at 2.
    ''' </summary>
    Rule_Type_Lparen_Integerliteral_Rparen = 97 '<Type> ::= <TypeName> Lparen IntegerLiteral Rparen
    ''' <summary>
    ''' The two integer arguments are at 2 and 4, with the Comma at 3. For a type written with (18,
    ''' 2), 18 is read from 2 and 2 from 4.
    ''' </summary>
    Rule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen = 98 '<Type> ::= <TypeName> Lparen IntegerLiteral Comma IntegerLiteral Rparen
    ''' <summary>
    ''' This rule has two children: the type name and the LparenMaxRparen token. There is no integer
    ''' to read.
    ''' </summary>
    Rule_Type_Lparenmaxrparen = 99 '<Type> ::= <TypeName> LparenMaxRparen
    Rule_Type2 = 100 '<Type> ::= <Type2>
    Rule_Taggedsqlstm = 101 '<TaggedSqlStm> ::= <Tag>
    ''' <summary>
    ''' Rules 102 to 109 form a one-child chain from &lt;SqlStm&gt; down to &lt;TaggedSqlStm&gt;.
    ''' </summary>
    Rule_Sqlstm = 102 '<SqlStm> ::= <Sqlstm2>
    Rule_Sqlstm2 = 103 '<SqlStm2> ::= <Sqlstm3>
    Rule_Sqlstm3 = 104 '<SqlStm3> ::= <Sqlstm4>
    Rule_Sqlstm4 = 105 '<SqlStm4> ::= <Sqlstm5>
    Rule_Sqlstm5 = 106 '<SqlStm5> ::= <Sqlstm6>
    Rule_Sqlstm6 = 107 '<SqlStm6> ::= <Sqlstm7>
    Rule_Sqlstm7 = 108 '<SqlStm7> ::= <Sqlstm8>
    Rule_Sqlstm8 = 109 '<Sqlstm8> ::= <TaggedSqlStm>
    ''' <summary>
    ''' Rules 110 and 111 make a single NumNumNum or Semi token a whole statement, so a lone Semi
    ''' reduces as a statement of its own.
    ''' </summary>
    Rule_Sqlstm_Numnumnum = 110 '<SqlStm> ::= NumNumNum
    Rule_Sqlstm_Semi = 111 '<SqlStm> ::= Semi
    Rule_Actionstm = 112 '<ActionStm> ::= <SoloIfStm>
    Rule_Actionstm2 = 113 '<ActionStm> ::= <IfElseStm>
    Rule_Actionstm3 = 114 '<ActionStm> ::= <BreakStm>
    Rule_Actionstm4 = 115 '<ActionStm> ::= <WhileStm>
    Rule_Actionstm5 = 116 '<ActionStm> ::= <LoggerClauseList>
    Rule_Query = 117 '<Query> ::= <Query2>
    Rule_Query2 = 118 '<Query2> ::= <Taggedsqlstm>
    Rule_Query3 = 119 '<Query2> ::= <DmlOrDdl>
    Rule_Selectdynamic_Selectdynamic = 120 '<SelectDynamic> ::= SelectDynamic
    Rule_Dml = 121 '<Dml> ::= <SelectStm>
    Rule_Dml2 = 122 '<Dml2> ::= <WithStm>
    Rule_Dml3 = 123 '<Dml3> ::= <DeleteFromStm>
    Rule_Dml4 = 124 '<Dml4> ::= <DeleteETLStm>
    Rule_Dml5 = 125 '<Dml5> ::= <TruncateStm>
    Rule_Dml6 = 126 '<Dml6> ::= <InsertAnsiStm>
    Rule_Dml7 = 127 '<Dml7> ::= <InsertValues>
    Rule_Dml8 = 128 '<Dml8> ::= <InsertRawStm>
    Rule_Dml9 = 129 '<DmlA> ::= <InsertIfNewStm>
    Rule_Dml10 = 130 '<DmlB> ::= <InsertOverwriteStm>
    Rule_Dml11 = 131 '<DmlC> ::= <UpdateSetStm>
    Rule_Dml12 = 132 '<DmlD> ::= <UpdateStm>
    Rule_Dml13 = 133 '<DmlE> ::= <MergeAnsiStm>
    Rule_Dml14 = 134 '<DmlF> ::= <MergeStm>
    Rule_Dml15 = 135 '<DmlFX> ::= <SelectIntegers>
    Rule_Dml16 = 136 '<DmlFXA> ::= <SelectFile>
    Rule_Etlstm = 137 '<EtlStm> ::= <EtlStm2>
    ''' <summary>
    ''' In rules 138 to 143 the wrapped statement is at 0 and the Semi at 1.
    ''' </summary>
    Rule_Etlstm2 = 138 '<EtlStm2> ::= <InsertOverwriteStm> Semi
    Rule_Etlstm3 = 139 '<EtlStm2> ::= <UpdateSetStm> Semi
    Rule_Etlstm4 = 140 '<EtlStm2> ::= <UpdateStm> Semi
    Rule_Etlstm5 = 141 '<EtlStm2> ::= <InsertIfNewStm> Semi
    Rule_Etlstm6 = 142 '<EtlStm2> ::= <DeleteETLStm> Semi
    Rule_Etlstm7 = 143 '<EtlStm2> ::= <MergeAnsiStm> Semi
    ''' <summary>
    ''' Rules 144 to 152 each hold one terminal, so the rule number alone identifies the merge kind
    ''' and no child needs to be read.
    ''' </summary>
    Rule_Mergetype_Upsert = 144 '<MergeType> ::= Upsert
    Rule_Mergetype_Clone = 145 '<MergeType> ::= Clone
    Rule_Mergetype_Soft_Delete = 146 '<MergeType> ::= Soft_Delete
    Rule_Mergetype_History = 147 '<MergeType> ::= History
    Rule_Mergetype_Upsert_All = 148 '<MergeType> ::= UpsertAll
    Rule_Mergetype_Update = 149 '<MergeType> ::= Update
    Rule_Mergetype_Scd1 = 150 '<MergeType> ::= Scd1
    Rule_Mergetype_Scd2 = 151 '<MergeType> ::= Scd2
    Rule_Mergetype = 152 '<MergeType> ::= SCD2Validate
    Rule_Development = 153 '<Development> ::= CreateTableStm
    Rule_Development2 = 154 '<Development2> ::= DropTableStm
    Rule_Development3 = 155 '<Development3> ::= CreateLinkedServerStm
    Rule_Development4 = 156 '<Development4> ::= CreateViewStm
    Rule_Development5 = 157 '<Development5> ::= CreateExtendedPropertyStm
    Rule_Development6 = 158 '<Development6> ::= CreateSchemaStm
    Rule_Development7 = 159 '<Development7> ::= CreateDatabaseStm
    Rule_Development8 = 160 '<Development8> ::= DropDatabaseStm
    Rule_Development9 = 161 '<Development9> ::= AlterDatabaseStm
    Rule_Development10 = 162 '<Development10> ::= UseDatabaseStm
    Rule_Development11 = 163 '<Development11> ::= KillStm
    Rule_Declarationstm = 164 '<DeclarationStm> ::= <Development>
    Rule_Declarationstm2 = 165 '<DeclarationStm> ::= <DeclareLogger>
    Rule_Declarationstm3 = 166 '<DeclarationStm> ::= <AssertStm>
    Rule_Ddl = 167 '<Ddl> ::= <DeclarationStm>
    Rule_Ddl2 = 168 '<Ddl2> ::= <CreateIndexStm>
    Rule_Ddl3 = 169 '<Ddl3> ::= <DropIndexStm>
    Rule_Ddl4 = 170 '<Ddl4> ::= <AssertSnowflakeStm>
    Rule_Ddl5 = 171 '<Ddl5> ::= <CheckSnowflakeLimit>
    Rule_Ddl6 = 172 '<Ddl6> ::= <CreateProcedureStm>
    Rule_Ddl7 = 173 '<Ddl7> ::= <DropProcedureStm>
    Rule_Ddl8 = 174 '<Ddl8> ::= <CreateFunctionStm>
    Rule_Ddl9 = 175 '<Ddl9> ::= <DropFunctionStm>
    Rule_Ddl10 = 176 '<Ddl10> ::= <CreateUserStm>
    Rule_Ddl11 = 177 '<Ddl11> ::= <AlterUserStm>
    Rule_Ddl12 = 178 '<Ddl12> ::= <DropUserStm>
    Rule_Ddl13 = 179 '<Ddl13> ::= <DropLoginStm>
    Rule_Ddl14 = 180 '<Ddl14> ::= <AlterRoleStm>
    Rule_Ddl15 = 181 '<Ddl15> ::= <CreateLoginStm>
    Rule_Ddl16 = 182 '<Ddl16> ::= <AlterTableAllConstraintsStm>
    Rule_Createstm = 183 '<CreateStm> ::= <CreateTableStm>
    Rule_Createstm2 = 184 '<CreateStm2> ::= <AlterTableStm>
    Rule_Createstm3 = 185 '<CreateStm2> ::= <DropViewStm>
    Rule_Createstm4 = 186 '<CreateStm2> ::= <CreateViewStm>
    Rule_Createstm5 = 187 '<CreateStm4> ::= <DropExtendedPropertyStm>
    Rule_Createstm6 = 188 '<CreateStm5> ::= <CreateExtendedPropertyStm>
    Rule_Createstm7 = 189 '<CreateStm6> ::= <CreateSchemaStm>
    Rule_Createstm8 = 190 '<CreateStm7> ::= <CreateDatabaseStm>
    Rule_Createstm9 = 191 '<CreateStm8> ::= <DropDatabaseStm>
    Rule_Createstm10 = 192 '<CreateStm9> ::= <AlterDatabaseStm>
    Rule_Createstm11 = 193 '<CreateStm9> ::= <KillStm>
    Rule_Dmlorddl = 194 '<DmlOrDdl> ::= <Dml>
    Rule_Dmlorddl2 = 195 '<DmlOrDdl> ::= <Ddl>
    Rule_Dmlorddl3 = 196 '<DmlOrDdl> ::= <Development>
    Rule_Freesqlstm_Sql = 197 '<FreeSqlStm> ::= <SqlStms>
    ''' <summary>
    ''' &lt;SqlStms&gt; is at 1.
    ''' </summary>
    Rule_Beginstm_Begin_End = 198 '<BeginStm> ::= Begin <SqlStms> End
    ''' <summary>
    ''' &lt;Try&gt; sits between Begin and the statements, so &lt;SqlStms&gt; is at 2 here, one
    ''' place later than in rule 198.
    ''' </summary>
    Rule_Begintrystm_Begin_Try_End = 199 '<BeginTryStm> ::= Begin <Try> <SqlStms> End
    Rule_Optionalcatch_Begincatch_End = 200 '<OptionalCatch> ::= Begin <Catch> <SqlStms> End
    ''' <summary>
    ''' A missing catch block reduces this empty rule, and its parent still gets the slot.
    ''' </summary>
    Rule_Optionalcatch = 201 '<OptionalCatch> ::=
    Rule_Try_Try = 202 '<Try> ::= <Try>
    Rule_Try = 203 '<Try> ::=
    Rule_Catch_Catch = 204 '<Catch> ::= catch
    Rule_Catch = 205 '<Catch> ::=
    Rule_Starttransactionstm_Start_Transaction = 206 '<StartTransactionStm> ::= Start <Transaction>
    Rule_Starttransactionstm_Begin_Transaction = 207 '<StartTransactionStm> ::= Begin <Transaction>
    Rule_Commitstm_Commit = 208 '<CommitStm> ::= Commit <Transaction>
    Rule_Rollbackstm_Rollback = 209 '<RollbackStm> ::= Rollback <Transaction>
    ''' <summary>
    ''' &lt;Transaction&gt; has an empty form (rule 211), so Commit or Rollback alone still reduces
    ''' rule 208 or 209 with two children.
    ''' </summary>
    Rule_Transaction_Transaction = 210 '<Transaction> ::= <Transaction>
    Rule_Transaction = 211 '<Transaction> ::=
    Rule_Throwstm_Throw = 212 '<ThrowStm> ::= Throw <ThrowArgument>
    Rule_Throwstm_Raise = 213 '<ThrowStm> ::= Raise <ThrowArgument>
    Rule_Raisestm_Raiserror_Lparen_Rparen = 214 '<RaiseStm> ::= Raiserror Lparen <ThrowArgument> Rparen
    Rule_Throwargument = 215 '<ThrowArgument> ::= <Value>
    ''' <summary>
    ''' The two values are at 0 and 2; rule 215 has only the one at 0.
    ''' </summary>
    Rule_Throwargument2 = 216 '<ThrowArgument> ::= <Value> Comma <Value>
    Rule_Unionstm = 217 '<UnionStm> ::= <SelectStm> <UnionStm2>
    Rule_Unionstm2 = 218 '<UnionStm2> ::= <UnionStm>
    Rule_Union_Union_All = 219 '<Union> ::= Union_All
    Rule_Union_Union = 220 '<Union> ::= Union
    Rule_Evaluate_Evaluate = 221 '<Evaluate> ::= Evaluate
    ''' <summary>
    ''' This rule has eight children in a fixed order: &lt;Select&gt; 0, &lt;CustomSelect&gt; 1,
    ''' &lt;Columns&gt; 2, &lt;FromClause&gt; 3, &lt;OptionalAdditionalLimitAdvanced&gt; 4,
    ''' &lt;ExclusiveOptional&gt; 5, &lt;UnionStm&gt; 6 and &lt;Evaluate&gt; 7. Rules 223, 226 and
    ''' 227 share the first six positions, so positions 0 to 5 can be read the same way for all
    ''' four.
    ''' </summary>
    Rule_Selectstm_Select = 222 '<SelectStm> ::= <Select> <CustomSelect> <Columns> <FromClause> <OptionalAdditionalLimitAdvanced> <ExclusiveOptional> <UnionStm> <Evaluate>
    ''' <summary>
    ''' Here position 6 holds a nested &lt;SelectStm&gt; and position 7 a Semi.
    ''' </summary>
    Rule_Selectstm_Select_Semi = 223 '<SelectStm> ::= <Select> <CustomSelect> <Columns> <FromClause> <OptionalAdditionalLimitAdvanced> <ExclusiveOptional> <SelectStm> Semi
    Rule_Selectstm = 224 '<SelectStm> ::= <Select2>
    Rule_Selectstm_Select2 = 225 '<SelectStm> ::= <Select3>
    ''' <summary>
    ''' Where is at 6, Lparen at 7, &lt;PredicateConcat&gt; at 8, Rparen at 9 and &lt;Evaluate&gt;
    ''' at 10. Rule 227 has the same shape with Filter at 6, so the two differ only in that keyword.
    ''' </summary>
    Rule_Selectstm_Select_Where = 226 '<SelectStm> ::= <Select> <CustomSelect> <Columns> <FromClause> <OptionalAdditionalLimitAdvanced> <ExclusiveOptional> Where Lparen <PredicateConcat> Rparen <Evaluate>
    Rule_Selectstm_Select_Filter = 227 '<SelectStm> ::= <Select> <CustomSelect> <Columns> <FromClause> <OptionalAdditionalLimitAdvanced> <ExclusiveOptional> Filter Lparen <PredicateConcat> Rparen <Evaluate>
    Rule_Selectstm_Select3 = 228 '<SelectStm> ::= <Select4>
    ''' <summary>
    ''' A select can reduce from a &lt;FromClause&gt; alone, with one child.
    ''' </summary>
    Rule_Selectstm_Select4 = 229 '<SelectStm> ::=  <FromClause>
    Rule_Fromclause_From_Database = 230 '<FromClause> ::= From Database
    ''' <summary>
    ''' From is at 0, &lt;FromTableList&gt; at 1, &lt;Materialize&gt; at 2, &lt;OptionalFrom&gt; at
    ''' 3 and &lt;WithColumnNames&gt; at 4. The last three have empty forms (rules 341, 689 and
    ''' 329), but all five positions are present even when only From and the list were written.
    ''' </summary>
    Rule_Fromclause_From = 231 '<FromClause> ::= From <FromTableList> <Materialize> <OptionalFrom> <WithColumnNames>
    ''' <summary>
    ''' When no From is written, this empty rule still fills position 3 of the enclosing select.
    ''' </summary>
    Rule_Fromclause_From2 = 232 '<FromClause> ::=
    ''' <summary>
    ''' The second child is a literal question mark terminal.
    ''' </summary>
    Rule_Fromclause_From_Question = 233 '<FromClause> ::= From ?
    Rule_Optionaldatabasename = 234 '<OptionalDatabaseName> ::= <DatabaseName>
    Rule_Optionaldatabasename2 = 235 '<OptionalDatabaseName> ::= <OptionalDatabaseName2>
    Rule_Optionaldatabasename3 = 236 '<OptionalDatabaseName> ::=
    Rule_Customselect = 237 '<CustomSelect> ::= <Tag>
    Rule_Customselect2 = 238 '<CustomSelect2> ::= <Tag>
    Rule_Customselect3 = 239 '<CustomSelect> ::=
    Rule_Columns = 240 '<Columns> ::= <Columns2>
    Rule_Columns2 = 241 '<Columns> ::= <Columns2>
    ''' <summary>
    ''' The table name is at 1, between Ltlt and Gtgt. Rule 243 is a single Tag token instead.
    ''' </summary>
    Rule_Tag_Ltlt_Gtgt = 242 '<Tag> ::= Ltlt <TableName> Gtgt
    Rule_Tag = 243 '<Tag> ::= Tag
    Rule_Columnnamelist_Comma = 244 '<ColumnNameList> ::= <ColumnName> Comma <ColumnNameList>
    Rule_Columnnamelist = 245 '<ColumnNameList> ::= <ColumnName>
    Rule_Columnname_Identifier = 246 '<ColumnName> ::= Identifier
    Rule_Columnlist_Comma = 247 '<ColumnList> ::= <Column> Comma <ColumnList>
    Rule_Columnlist = 248 '<ColumnList> ::= <Column>
    Rule_Columnalias = 249 '<ColumnAlias> ::= <ColumnAlias2>
    Rule_Columnalias2 = 250 '<ColumnAlias2> ::= StringLiteral
    Rule_Key_Key = 251 '<Key> ::= Key
    Rule_Key = 252 '<Key> ::=
    Rule_Column = 253 '<Column> ::= <Expression> <ColumnAlias>
    Rule_Column_Calculate = 254 '<Column> ::= <CalculateCombine> <ColumnAlias>
    Rule_Column_Computed = 255 '<Column> ::= <Bundle> <ColumnAlias>
    ''' <summary>
    ''' The alias is at 0 and the value at 2. Rule 257 has no Eq, so its value is at 1.
    ''' </summary>
    Rule_Column_Eq = 256 '<Column> ::= <ColumnAlias2> Eq <ExpressionOrPredicate>
    Rule_Column_Eq2 = 257 '<Column> ::= <ColumnAlias2> <ExpressionOrPredicate>
    Rule_Simplecolumn = 258 '<SimpleColumn> ::= <Expression> <SimpleColumnProperties>
    Rule_Simplecolumnproperties = 259 '<SimpleColumnProperties> ::= <ColumnAlias> <Key>
    Rule_Simplecolumnlist_Comma = 260 '<SimpleColumnList> ::= <SimpleColumn> Comma <SimpleColumnList>
    Rule_Simplecolumnlist = 261 '<SimpleColumnList> ::= <SimpleColumn>
    Rule_Columnproperties = 262 '<ColumnProperties> ::= <Key> <ColumnAlias>
    ''' <summary>
    ''' Each extra pair of '@' wraps one more reduction of this rule around the inner bundle, so
    ''' @@…@@ reduces rule 264 first and then this rule.
    ''' </summary>
    Rule_Bundle_Bundle = 263 '<Bundle> ::= '@' <Bundle> '@'
    ''' <summary>
    ''' '@' is at 0, &lt;BundleType&gt; at 1, &lt;Nomerge&gt; at 2, &lt;NoGroup&gt; at 3,
    ''' &lt;DefaultCombineValue&gt; at 4 and the closing '@' at 5. Positions 1 to 4 all have empty
    ''' forms (rules 269, 272, 274 and 276) but keep their slots.
    ''' </summary>
    Rule_Bundle = 264 '<Bundle> ::= '@' <BundleType> <Nomerge> <NoGroup> <DefaultCombineValue> '@'
    Rule_Bundletype_None = 265 '<BundleType> ::= None
    Rule_Bundletype_Remove = 266 '<BundleType> ::= Remove
    Rule_Bundletype_Function_Identifier = 267 '<BundleType> ::= Function Identifier
    Rule_Bundletype_Calculate = 268 '<BundleType> ::= CalculateCombine
    Rule_Bundletype = 269 '<BundleType> ::=
    Rule_Nomerge_No_merge = 270 '<NoMerge> ::= No_merge
    Rule_Nomerge_Nominusmerge = 271 '<NoMerge> ::= NoMinusMerge
    Rule_Nomerge = 272 '<NoMerge> ::=
    Rule_Nogroup_No_group = 273 '<NoGroup> ::= No_group
    Rule_Nogroup = 274 '<NoGroup> ::=
    ''' <summary>
    ''' The literal is at 1.
    ''' </summary>
    Rule_Defaultcombinevalue_Defaultminusvalue = 275 '<DefaultCombineValue> ::= DefaultMinusValue <Literal>
    Rule_Defaultcombinevalue = 276 '<DefaultCombineValue> ::=
    Rule_Columnassigmentlist_Comma = 277 '<ColumnAssigmentList> ::= <ColumnAssigment> Comma <ColumnAssigmentList>
    ''' <summary>
    ''' This list is right-recursive, so assignments reduce from the last one back to the first.
    ''' </summary>
    Rule_Columnassigmentlist = 278 '<ColumnAssigmentList> ::= <ColumnAssigment>
    Rule_Columnassigment_Eq = 279 '<ColumnAssigment> ::= <ColumnName> Eq <ExpressionOrPredicate>
    Rule_Restriction_All = 280 '<Restriction> ::= All
    Rule_Restriction_Distinct = 281 '<Restriction> ::= <Distinct>
    Rule_Restriction = 282 '<Restriction> ::=
    Rule_Top = 283 '<Top> ::= <Top2>
    Rule_Top2 = 284 '<Top2> ::= <TopArgument>
    Rule_Topargument = 285 '<TopArgument> ::= <Duplicates> <TopArgument2>
    Rule_Topargument2 = 286 '<TopArgument2> ::= <OnlyOrPercent> <TopArgument3>
    Rule_Topargument3 = 287 '<TopArgument3> ::= <SkipN>
    Rule_Topargument4 = 288 '<TopArgument3> ::= <RowN>
    Rule_Topargument5 = 289 '<TopArgument3> ::= <TopN>
    ''' <summary>
    ''' In rules 290 to 292 the IntegerLiteral is at 1.
    ''' </summary>
    Rule_Rown_Row_Integerliteral = 290 '<RowN> ::= Row IntegerLiteral
    Rule_Skipn_Skip_Integerliteral = 291 '<SkipN> ::= Skip IntegerLiteral
    Rule_Topn_Top_Integerliteral = 292 '<TopN> ::= Top IntegerLiteral
    Rule_Duplicates_Duplicates = 293 '<Duplicates> ::= Duplicates
    Rule_Only_Only = 294 '<Only> ::= <OnlyOrPercent>
    Rule_Only = 295 '<OnlyOrPercent> ::= Only
    Rule_Percent_Percent = 296 '<Percent> ::= <OnlyOrPercent>
    Rule_Percent = 297 '<OnlyOrPercent> ::= Percent
    Rule_Topover = 298 '<TopOver> ::= <Top>
    Rule_Comparestm_Compare = 299 '<CompareStm> ::= <CombineStm> Compare
    Rule_Combinestm_Combine = 300 '<CombineStm> ::= <CombineBy>
    Rule_Combineby = 301 '<CombineBy> ::= <CombineBy2>
    Rule_Combineby_By = 302 '<CombineBy> by
    Rule_Combineby2 = 303 '<CombineBy2> ::= <Combineoptionjointype>
    Rule_Calculatecombine_Calculate = 304 '<CalculateCombine> ::= Calculate
    Rule_Calculatecombine = 305 '<CalculateCombine> ::= <Functionword>
    Rule_Combineoptions_With = 306 '<CombineOptions> ::= With <ColumnList>
    Rule_Combineoptions = 307 '<CombineOptions> ::= commaColumnList
    Rule_Combineoptionjointype_Left_Join = 308 '<CombineOptionJoinType> ::= Left_Join
    Rule_Combineoptionjointype_Full_Join = 309 '<CombineOptionJoinType> ::= Full_Join
    Rule_Combineoptionjointype_Inner_Join = 310 '<CombineOptionJoinType> ::= Inner_Join
    Rule_Combineoptionjointype_Union_All = 311 '<CombineOptionJoinType> ::= Union_All
    ''' <summary>
    ''' &lt;CellList&gt; is at 2.
    ''' </summary>
    Rule_Rows_Rows_Lparen_Rparen = 312 '<Rows> ::= Rows Lparen <CellList> Rparen
    ''' <summary>
    ''' &lt;ColumnName&gt; is at 1 and &lt;CellList&gt; at 2.
    ''' </summary>
    Rule_Rows_Column = 313 '<Rows> ::= Column <ColumnName> <CellList>
    Rule_Rows_Row = 314 '<Rows> ::= Row <RowList>
    ''' <summary>
    ''' &lt;RowList&gt; is at 4, after Lparen, Values, Rparen and Lparen.
    ''' </summary>
    Rule_Rows_Lparen_Values_Rparen_Lparen_Rparen = 315 '<Rows> ::= Lparen Values Rparen Lparen <RowList> Rparen
    Rule_Celllist_Comma = 316 '<CellList> ::= <Cell> Comma <CellList>
    Rule_Celllist = 317 '<CellList> ::= <Cell>
    Rule_Row_Lparen_Rparen = 318 '<Row> ::= Lparen <CellList> Rparen
    Rule_Rowlist = 319 '<RowList> ::= <Row> <RowList2>
    ''' <summary>
    ''' With &lt;OptionalComma&gt; able to be empty (rule 322), rows may be written with or without
    ''' commas between them. The two ways differ only in whether rule 321 or 322 reduces.
    ''' </summary>
    Rule_Rowlist2 = 320 '<RowList2> ::= <OptionalComma> <RowList>
    Rule_Optionalcomma_Comma = 321 '<OptionalComma> ::= Comma
    Rule_Optionalcomma = 322 '<OptionalComma> ::=
    Rule_Cell = 323 '<Cell> ::= <Expression>
    ''' <summary>
    ''' The expression is at 2 here, while in rule 325 it is at 1, after the alias.
    ''' </summary>
    Rule_Cell_Eq = 324 '<Cell> ::= <ColumnName> Eq <Expression>
    Rule_Cell2 = 325 '<Cell> ::= <ColumnAlias2> <Expression>
    ''' <summary>
    ''' Integers is at 0, Between at 1, the first IntegerLiteral at 2, And at 3 and the second
    ''' IntegerLiteral at 4. For integers between 1 and 5, 1 is read from 2 and 5 from 4.
    ''' </summary>
    Rule_Selectintegers_Integers_Between_And = 326 '<SelectIntegers> ::= Integers Between IntegerLiteral And IntegerLiteral
    ''' <summary>
    ''' File is at 0, the location or string at 1, &lt;WithColumnNames&gt; at 2 and
    ''' &lt;Separator&gt; at 3. Both of the last two can be empty.
    ''' </summary>
    Rule_Selectfile_File = 327 '<SelectFile> ::= File <FileLocationOrString> <WithColumnNames> <Separator>
    Rule_Withcolumnnames_With_Column_Names = 328 '<WithColumnNames> ::= With Column Names
    Rule_Withcolumnnames = 329 '<WithColumnNames> ::=
    ''' <summary>
    ''' The separator value is a &lt;StringValue&gt; at 1, so it can be a string, text or
    ''' interpolated text literal (rules 11 to 13).
    ''' </summary>
    Rule_Separator_Separator = 330 '<Separator> ::= Separator <StringValue>
    Rule_Separator = 331 '<Separator> ::=
    Rule_Withstm_With = 332 '<WithStm> ::= With <WithList>
    ''' <summary>
    ''' A With keyword alone reduces this rule with no list.
    ''' </summary>
    Rule_Withstm = 333 '<WithStm> ::= With
    Rule_Withlist = 334 '<WithList> ::= <WithList2>
    Rule_Withlist2 = 335 '<WithList2> ::= <WithItem>
    ''' <summary>
    ''' The alias is at 0 and &lt;CreateColumnList&gt; at 2. Rule 337 has the same positions with a
    ''' &lt;ColumnNameList&gt; at 0.
    ''' </summary>
    Rule_Withitem_Lparen_Rparen = 336 '<WithItem> ::= <ColumnAlias2> Lparen <CreateColumnList> Rparen
    Rule_Withitem_Lparen_Rparen2 = 337 '<WithItem> ::= <ColumnNameList> Lparen <CreateColumnList> Rparen
    Rule_Databasename_Identifier = 338 '<DatabaseName> ::= Identifier
    Rule_Tablename_Identifier = 339 '<TableName> ::= Identifier
    Rule_Materialize_Materialize = 340 '<Materialize> ::= Materialize
    Rule_Materialize = 341 '<Materialize> ::=
    Rule_Materializeinto_Into = 342 '<MaterializeInto> ::= Into <TableName>
    Rule_Materializeinto = 343 '<MaterializeInto> ::=
    Rule_Tablealias = 344 '<TableAlias> ::= <TableAlias2>
    Rule_Tablealias2 = 345 '<TableAlias2> ::= StringLiteral
    Rule_Tablealiasname_Identifier = 346 '<TableAliasName> ::= Identifier
    Rule_Optionaltablealiasname = 347 '<OptionalTableAliasName> ::= <TableAliasName>
    Rule_Optionaltablealiasname2 = 348 '<OptionalTableAliasName> ::=
    ''' <summary>
    ''' This list is right-recursive, and so is the &lt;FromTableList&gt; in rules 351 and 352.
    ''' </summary>
    Rule_Tablenamelist_Comma = 349 '<TableNameList> ::= <TableNameAsAlias> Comma <TableNameList>
    Rule_Tablenamelist = 350 '<TableNameList> ::= <TableNameAsAlias>
    Rule_Fromtablelist_Comma = 351 '<FromTableList> ::= <FromTable> Comma <FromTableList>
    Rule_Fromtablelist = 352 '<FromTableList> ::= <FromTable>
    Rule_Tablenameasalias = 353 '<TableNameAsAlias> ::= <TableName> <TableAlias>
    ''' <summary>
    ''' Here the parentheses hold only an &lt;OptionalComma&gt;, so () and (,) both reduce here as a
    ''' list with no expressions. Rules 356 and 549 take the same two inputs in the same way.
    ''' </summary>
    Rule_Emptyableexpressionlist = 354 '<EmptyableExpressionList> ::= <Lparen> <OptionalComma> <Rparen>
    Rule_Emptyableexpressionlist2 = 355 '<EmptyableExpressionList> ::= <Lparen> <ExpressionList> <Rparen>
    Rule_Expressionlistoptional_Lparen_Rparen = 356 '<ExpressionListOptional> ::= Lparen <OptionalComma> Rparen
    Rule_Expressionlistoptional = 357 '<ExpressionListOptional> ::= <EmptyableExpressionList>
    Rule_Fromtable = 358 '<FromTable> ::= <FromTable>
    Rule_Resultset = 359 '<ResultSet> ::= <Expression>
    ''' <summary>
    ''' The list is at 1. In rule 362 Union comes first, so its list is at 2.
    ''' </summary>
    Rule_Resultset_Lparen_Rparen = 360 '<ResultSet> ::= Lparen <ExpressionList> Rparen
    Rule_Resultset2 = 361 '<ResultSet> ::= <ExpressionOrPredicate>
    Rule_Resultset_Union_Lparen_Rparen = 362 '<ResultSet> ::= Union Lparen <ExpressionOrRows> Rparen
    Rule_Subquery = 363 '<Subquery> ::= <TableName>
    Rule_Subquery2 = 364 '<Subquery> ::= <ResultSet>
    Rule_Subquery3 = 365 '<Subquery> ::= <SelectDerivedTable>
    Rule_Tablefilter_Filter_Lparen_Rparen = 366 '<TableFilter> ::= Filter Lparen <PredicateConcat> Rparen
    Rule_Tablefilter = 367 '<TableFilter> ::=  <TableFilter>
    Rule_Tablecolumns_Columns_Lparen_Rparen = 368 '<TableColumns> ::= Columns Lparen <Columns> Rparen
    Rule_Tablecolumns = 369 '<TableColumns> ::=  <TableColumns>
    Rule_Optionaladd_Add = 370 '<OptionalAdd> ::= AddOptionalJoinKeyword
    Rule_Optionaladd = 371 '<OptionalAdd> ::=
    Rule_Joinlist = 372 '<JoinList> ::= <JoinList2>
    Rule_Joinlist2 = 373 '<JoinList2> ::= <Join> <JoinList>
    Rule_Join_Join = 374 '<Join> ::= <Join2>
    Rule_Join_Inner_Join = 375 '<Join> ::= <Join3>
    Rule_Join_Left_Join = 376 '<Join> ::= <Join4>
    Rule_Join_Right_Join = 377 '<Join> ::= <Join5>
    Rule_Join_Full_Join = 378 '<Join> ::= <Join6>
    Rule_Join_Anti_Join = 379 '<Join> ::= <Join7>
    Rule_Join_Semi_Join = 380 '<Join8> ::= <Join7>
    Rule_Join_Cross_Join = 381 '<Join> ::= <Join8>
    Rule_Join_Cross_Apply = 382 '<Join> ::= <Join9>
    Rule_Join_Outer_Apply = 383 '<Join> ::= <Join10>
    Rule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen = 384 '<Join> ::= <Join11>
    Rule_Join_Calculate_Lparen_Rparen = 385 '<Join> ::= <Join12>
    Rule_Optionaljoinkeyword_Join = 386 '<OptionalJoinKeyword> ::= <JoinKeyword>
    Rule_Optionaljoinkeyword = 387 '<OptionalJoinKeyword> ::=
    Rule_Lateral_Lateral = 388 '<Lateral> ::= Lateral
    Rule_Lateral = 389 '<Lateral> ::=
    Rule_Remote_Remote = 390 '<Remote> ::= Remote
    Rule_Remote = 391 '<Remote> ::=
    Rule_Outer_Outer = 392 '<Outer> ::= Outer
    Rule_Outer = 393 '<Outer> ::=
    ''' <summary>
    ''' &lt;Remote&gt; is at 0, &lt;Lateral&gt; at 1 and &lt;FromTable&gt; at 2. The first two can
    ''' be empty (rules 391 and 389).
    ''' </summary>
    Rule_Crossfromtable = 394 '<CrossFromTable> ::= <Remote> <Lateral> <FromTable>
    Rule_Crossfromtable_Where_Lparen_Rparen = 395 '<CrossFromTable> ::= Where Lparen <PredicateAdvanced> Rparen
    ''' <summary>
    ''' This rule has three children and rule 397 has two. &lt;OptionalOn2&gt; is at 0 in both.
    ''' </summary>
    Rule_On_On = 396 '<On> ::= <OptionalOn2> <Outer> On
    Rule_On_Using = 397 '<On> ::= <OptionalOn2> Using
    Rule_Optionalon = 398 '<OptionalOn> ::= <On>
    Rule_Optionalon2 = 399 '<OptionalOn> ::=
    Rule_Usingdefinition = 400 '<UsingDefinition> ::= <UsingDefinition> Comma
    Rule_Usingdefinition_Lparen_Rparen = 401 '<UsingDefinition> ::= <UsingDefinition> Lparen <Option> Rparen
    Rule_Usingoption_Option_Lparen_Rparen = 402 '<UsingOption> ::= Option Lparen <Option> Rparen
    Rule_Usingoption = 403 '<UsingOption> ::= <Option>
    ''' <summary>
    ''' The two aliases are at 1 and 3.
    ''' </summary>
    Rule_Option_Between = 404 '<Option> ::= Between <ColumnAlias> And <ColumnAlias>
    Rule_Option = 405 '<Option> ::= <ColumnList>
    Rule_Columnandaliaslist_Comma = 406 '<ColumnAndAliasList> ::= <ColumnAndAlias> Comma <ColumnAndAliasList>
    Rule_Columnandaliaslist = 407 '<ColumnAndAliasList> ::= <ColumnAndAlias>
    Rule_Columnandalias = 408 '<ColumnAndAlias> ::= <Expression> <OptionalColumnName>
    Rule_Optionalcolumnname = 409 '<OptionalColumnName> ::= <ColumnAlias>
    Rule_Optionalcolumnname2 = 410 '<OptionalColumnName> ::=
    Rule_Checksnowflake_Check_Snowflake = 411 '<CheckSnowflake> ::= Check_Snowflake
    Rule_Checksnowflake = 412 '<CheckSnowflake> ::= <CheckSnowflakeLimit>
    ''' <summary>
    ''' The IntegerLiteral is at 1. Rule 414 is a single token instead.
    ''' </summary>
    Rule_Checksnowflakelimit_Limit_Integerliteral = 413 '<CheckSnowflakeLimit> ::= Limit IntegerLiteral
    Rule_Checksnowflakelimit = 414 '<CheckSnowflakeLimit> ::= CheckSnowflakeConstant
    Rule_Whenpredicate_When = 415 '<WhenPredicate> ::= WhenFunction <PredicateAdvanced>
    ''' <summary>
    ''' &lt;PredicateConcat&gt; is at 2. Rule 415 has only two children, with its predicate at 1.
    ''' </summary>
    Rule_Whenpredicate = 416 '<WhenPredicate> ::= WhenOrIif Lparen <PredicateConcat> Rparen
    Rule_Whereclause_Where = 417 '<WhereClause> ::= Where <PredicateAdvanced>
    Rule_Whereclause = 418 '<WhereClause> ::=
    Rule_Groupclause_Group_By = 419 '<GroupClause> ::= Group_By <CellList>
    ''' <summary>
    ''' Group_By_All is a single token with no cell list.
    ''' </summary>
    Rule_Groupclause_Group_By_All = 420 '<GroupClause> ::= Group_By_All
    Rule_Groupclause = 421 '<GroupClause> ::=
    Rule_Orderby_Order_By = 422 '<OrderBy> ::= Order_By <OrderList>
    Rule_Optionalorderby = 423 '<OptionalOrderBy> ::= <OrderBy>
    Rule_Optionalorderby2 = 424 '<OptionalOrderBy> ::=
    Rule_Orderlist_Comma = 425 '<OrderList> ::= <OrderItem> Comma <OrderList>
    Rule_Orderlist = 426 '<OrderList> ::= <OrderItem>
    ''' <summary>
    ''' &lt;Cell&gt; is at 0 and &lt;SortType&gt; at 1. When no direction is written, rule 431
    ''' reduces with no token, so the direction used then comes from the handling of rule 431.
    ''' </summary>
    Rule_Orderitem = 427 '<OrderItem> ::= <Cell> <SortType>
    Rule_Orderitem_All = 428 '<OrderItem> ::= All <SortType>
    Rule_Sorttype_Asc = 429 '<SortType> ::= Asc
    Rule_Sorttype_Desc = 430 '<SortType> ::= Desc
    Rule_Sorttype = 431 '<SortType> ::=
    Rule_Havingclause_Having = 432 '<HavingClause> ::= Having <PredicateAdvanced>
    Rule_Havingclause = 433 '<HavingClause> ::=
    Rule_Qualifyclause_Qualify = 434 '<QualifyClause> ::= Qualify <PredicateAdvanced>
    Rule_Qualifyclause = 435 '<QualifyClause> ::=
    ''' <summary>
    ''' And and Or share one precedence level and are both left-recursive, so a Or b And c groups as
    ''' (a Or b) And c. With a true, b false and c false this gives false. The operand on the right
    ''' of each operator is a &lt;PredicateListAdvanced&gt;, read at position 2.
    ''' </summary>
    Rule_Expressionorpredicate_And = 436 '<ExpressionOrPredicate> ::= <ExpressionOrPredicate> And <PredicateListAdvanced>
    Rule_Expressionorpredicate_Or = 437 '<ExpressionOrPredicate> ::= <ExpressionOrPredicate> Or <PredicateListAdvanced>
    Rule_Expressionorpredicate = 438 '<ExpressionOrPredicate> ::= <PredicateListAdvanced>
    Rule_Predicatelistadvanced = 439 '<PredicateListAdvanced> ::= <ExpressionAdvanced>
    ''' <summary>
    ''' In rules 440 to 465 the left operand is not a child. Each production starts with its
    ''' operator, and the right side follows.
    ''' </summary>
    Rule_Predicateadvanced_Eq = 440 '<PredicateAdvanced> ::= Eq <ExpressionAdvanced>
    Rule_Predicateadvanced_Lt = 441 '<PredicateAdvanced> ::= Lt <ExpressionAdvanced>
    Rule_Predicateadvanced_Lteq = 442 '<PredicateAdvanced> ::= Lteq <ExpressionAdvanced>
    Rule_Predicateadvanced_Gt = 443 '<PredicateAdvanced> ::= Gt <ExpressionAdvanced>
    Rule_Predicateadvanced_Gteq = 444 '<PredicateAdvanced> ::= Gteq <ExpressionAdvanced>
    Rule_Predicateadvanced_Ltgt = 445 '<PredicateAdvanced> ::= Ltgt <ExpressionAdvanced>
    Rule_Predicateadvanced_Exclameq = 446 '<PredicateAdvanced> ::= Exclameq <ExpressionAdvanced>
    Rule_Predicateadvanced_Ends_With = 447 '<PredicateAdvanced> ::= Ends_With <ExpressionAdvanced>
    Rule_Predicateadvanced_Starts_With = 448 '<PredicateAdvanced> ::= Starts_With <ExpressionAdvanced>
    Rule_Predicateadvanced_Contains = 449 '<PredicateAdvanced> ::= Contains <ExpressionAdvanced>
    Rule_Predicateadvanced_Ends_With_Lparen_Rparen = 450 '<PredicateAdvanced> ::= Ends_With Lparen <ExpressionOrRows> Rparen
    Rule_Predicateadvanced_Starts_With_Lparen_Rparen = 451 '<PredicateAdvanced> ::= Starts_With Lparen <ExpressionOrRows> Rparen
    Rule_Predicateadvanced_Contains_Lparen_Rparen = 452 '<PredicateAdvanced> ::= Contains Lparen <ExpressionOrRows> Rparen
    Rule_Predicateadvanced_Like = 453 '<PredicateAdvanced> ::= Like <ExpressionAdvanced>
    ''' <summary>
    ''' The two bounds are at 1 and 3.
    ''' </summary>
    Rule_Predicateadvanced_Between_And = 454 '<PredicateAdvanced> ::= Between <ExpressionAdvanced> And <ExpressionAdvanced>
    Rule_Predicateadvanced_Is_Null = 455 '<PredicateAdvanced> ::= Is <Null> <ExpressionListAdvanced>
    Rule_Predicateadvanced_Is_Undefined = 456 '<PredicateAdvanced> ::= Is Undefined
    Rule_Predicateadvanced_Is_Select_all = 457 '<PredicateAdvanced> ::= Is Select_all <ExpressionListAdvanced>
    Rule_Predicateadvanced_In_Lparen_Rparen = 458 '<PredicateAdvanced> ::= In Lparen <ExpressionOrRows> Rparen
    Rule_Predicateadvanced_In = 459 '<PredicateAdvanced> ::= In <Subquery>
    ''' <summary>
    ''' Not and In each take a position, so the list is at 3 here. In rule 458 it is at 2.
    ''' </summary>
    Rule_Predicateadvanced_In_Lparen_Rparen2 = 460 '<PredicateAdvanced> ::= Not In Lparen <ExpressionOrRows> Rparen
    Rule_Predicateadvanced_That_Lparen_Rparen = 461 '<PredicateAdvanced> ::= That Lparen <ThatSubquery> Rparen
    Rule_Predicateadvanced_Exists_Lparen_Rparen = 462 '<PredicateAdvanced> ::= Exists Lparen <Expression> Rparen
    Rule_Predicateadvanced_Is_In_Lparen_Rparen = 463 '<PredicateAdvanced> ::= Is In Lparen <ExpressionList> Rparen
    ''' <summary>
    ''' Is, Distinct and From take positions 0 to 2, so the expression is at 3.
    ''' </summary>
    Rule_Predicateadvanced_Is_Distinct_From = 464 '<PredicateAdvanced> ::= Is Distinct From <ExpressionAdvanced>
    ''' <summary>
    ''' This rule reduces with no operator and no operand, so code for &lt;PredicateAdvanced&gt;
    ''' must accept a predicate with nothing in it.
    ''' </summary>
    Rule_Predicateadvanced = 465 '<PredicateAdvanced> ::=
    ''' <summary>
    ''' In rules 466 to 468 the expression is at 1. Rule 469 is empty.
    ''' </summary>
    Rule_Optionaladditionallimitadvanced_Lt = 466 '<OptionalAdditionalLimitAdvanced> ::= Lt <ExpressionAdvanced>
    Rule_Optionaladditionallimitadvanced_Lteq = 467 '<OptionalAdditionalLimitAdvanced> ::= Lteq <ExpressionAdvanced>
    Rule_Optionaladditionallimitadvanced_Eq = 468 '<OptionalAdditionalLimitAdvanced> ::= Eq <ExpressionAdvanced>
    Rule_Optionaladditionallimitadvanced = 469 '<OptionalAdditionalLimitAdvanced> ::=
    Rule_Exclusiveoptional = 470 '<ExclusiveOptional> ::= <ExclusiveOptional2>
    Rule_Exclusiveoptional2 = 471 '<ExclusiveOptional2> ::= <Exclusive>
    Rule_Exclusive_Exclusive = 472 '<Exclusive> ::= Exclusive
    Rule_Exclusive_Excl = 473 '<Exclusive::= Excl>
    Rule_Inclusive_Inclusive = 474 '<Inclusive> ::= Inclusive
    Rule_Inclusive_Incl = 475 '<Inclusive> ::= Incl
    Rule_Inclusive = 476 '<Inclusive> ::=
    ''' <summary>
    ''' The additive operators are left-recursive on &lt;ExpressionAdvanced&gt;, so 10 - 4 - 3
    ''' reduces 10 - 4 first and yields 3, not 9. Div and Percent sit one level lower on
    ''' &lt;MultExpressionAdvanced&gt;, so 8 - 6 / 2 reduces 6 / 2 first and yields 5.
    ''' </summary>
    Rule_Expressionadvanced_Plus = 477 '<ExpressionAdvanced> ::= <ExpressionAdvanced> Plus <MultExpressionAdvanced>
    Rule_Expressionadvanced_Minus = 478 '<ExpressionAdvanced> ::= <ExpressionAdvanced> Minus <MultExpressionAdvanced>
    Rule_Expressionadvanced = 479 '<ExpressionAdvanced> ::= <MultExpressionAdvanced>
    Rule_Expressionadvanced_Times = 480 '<MultExpressionAdvanced> ::= <ExpressionAdvanced> Times <UnaryExpAdvanced>
    Rule_Multexpressionadvanced_Times = 481 '<MultExpressionAdvanced> ::= <MultExpressionAdvanced> Times <UnaryExpAdvanced>
    Rule_Multexpressionadvanced_Div = 482 '<MultExpressionAdvanced> ::= <MultExpressionAdvanced> Div <UnaryExpAdvanced>
    Rule_Multexpressionadvanced_Percent = 483 '<MultExpressionAdvanced> ::= <MultExpressionAdvanced> Percent <UnaryExpAdvanced>
    Rule_Multexpressionadvanced = 484 '<MultExpressionAdvanced> ::= <UnaryExpAdvanced>
    ''' <summary>
    ''' The prefix operators recurse to the right, so - - 5 reduces 5 first, then the inner Minus
    ''' and then the outer one.
    ''' </summary>
    Rule_Unaryexpadvanced_Minus = 485 '<UnaryExpAdvanced> ::= Minus <UnaryExpAdvanced>
    Rule_Unaryexpadvanced_Plus = 486 '<UnaryExpAdvanced> ::= Plus <UnaryExpAdvanced>
    Rule_Unaryexpadvanced_Tilde = 487 '<UnaryExpAdvanced> ::= Tilde <UnaryExpAdvanced>
    Rule_Unaryexpadvanced = 488 '<UnaryExpAdvanced> ::= <TextLiteralValue>
    ''' <summary>
    ''' This rule groups And and Or the same way as rule 436: at one precedence level, left to
    ''' right.
    ''' </summary>
    Rule_Predicateconcat_And = 489 '<PredicateConcat> ::= <PredicateConcat> And <Predicate>
    Rule_Predicateconcat_Or = 490 '<PredicateConcat> ::= <PredicateConcat> Or <Predicate>
    Rule_Predicateconcat = 491 '<PredicateConcat> ::= <Predicate>
    Rule_Not_Not = 492 '<Not> ::= Not
    Rule_Not = 493 '<Not> ::=
    ''' <summary>
    ''' Rules 494 to 518 repeat the &lt;PredicateAdvanced&gt; shapes with &lt;Expression&gt;
    ''' operands. Rule 518 lets a bare expression stand as a predicate.
    ''' </summary>
    Rule_Predicate_Eq = 494 '<Predicate> ::= Eq <Expression>
    Rule_Predicate_Lt = 495 '<Predicate> ::= Lt <Expression>
    Rule_Predicate_Lteq = 496 '<Predicate> ::= Lteq <Expression>
    Rule_Predicate_Gt = 497 '<Predicate> ::= Gt <Expression>
    Rule_Predicate_Gteq = 498 '<Predicate> ::= Gteq <Expression>
    Rule_Predicate_Ltgt = 499 '<Predicate> ::= Ltgt <Expression>
    Rule_Predicate_Exclameq = 500 '<Predicate> ::= Exclameq <Expression>
    Rule_Predicate_Ends_With = 501 '<Predicate> ::= Ends_With <Expression>
    Rule_Predicate_Starts_With = 502 '<Predicate> ::= Starts_With <Expression>
    Rule_Predicate_Contains = 503 '<Predicate> ::= Contains <Expression>
    Rule_Predicate_Ends_With_Lparen_Rparen = 504 '<Predicate> ::= Ends_With Lparen <ExpressionOrRows> Rparen
    Rule_Predicate_Starts_With_Lparen_Rparen = 505 '<Predicate> ::= Starts_With Lparen <ExpressionOrRows> Rparen
    Rule_Predicate_Contains_Lparen_Rparen = 506 '<Predicate> ::= Contains Lparen <ExpressionOrRows> Rparen
    Rule_Predicate_Like = 507 '<Predicate> ::= Like <Expression>
    Rule_Predicate_Between_And = 508 '<Predicate> ::= Between <Expression> And <Expression>
    Rule_Predicate_Is_Null = 509 '<Predicate> ::= Is <Null>
    Rule_Predicate_Is_Undefined = 510 '<Predicate> ::= Is Undefined
    Rule_Predicate_Is_Select_all = 511 '<Predicate> ::= Is Select_all
    Rule_Predicate_In_Lparen_Rparen = 512 '<Predicate> ::= In Lparen <ExpressionOrRows> Rparen
    Rule_Predicate_In = 513 '<Predicate> ::= In <Subquery>
    Rule_Predicate_In_Lparen_Rparen2 = 514 '<Predicate> ::= Not In Lparen <ExpressionOrRows> Rparen
    Rule_Predicate_That_Lparen_Rparen = 515 '<Predicate> ::= That Lparen <ThatSubquery> Rparen
    Rule_Predicate_Exists_Lparen_Rparen = 516 '<Predicate> ::= Exists Lparen <Expression> Rparen
    Rule_Predicate_Is_Distinct_From = 517 '<Predicate> ::= Is Distinct From <Expression>
    Rule_Predicate = 518 '<Predicate> ::= <Expression>
    ''' <summary>
    ''' In rules 519 to 521 the expression is at 1.
    ''' </summary>
    Rule_Optionaladditionallimit_Lt = 519 '<OptionalAdditionalLimit> ::= Lt <Expression>
    Rule_Optionaladditionallimit_Lteq = 520 '<OptionalAdditionalLimit> ::= Lteq <Expression>
    Rule_Optionaladditionallimit_Eq = 521 '<OptionalAdditionalLimit> ::= Eq <Expression>
    Rule_Optionaladditionallimit = 522 '<OptionalAdditionalLimit> ::=
    Rule_Thatsubquery = 523 '<ThatSubquery> ::= <Subquery> <OptionalAdditionalLimit>
    ''' <summary>
    ''' &lt;TableColumns&gt; is at 1 and the limit at 2. In rule 523 the limit is at 1.
    ''' </summary>
    Rule_Thatsubquery2 = 524 '<ThatSubquery> ::= <Subquery> <TableColumns> <OptionalAdditionalLimit>
    ''' <summary>
    ''' This list is right-recursive, so the last expression reduces first.
    ''' </summary>
    Rule_Expressionlist_Comma = 525 '<ExpressionList> ::= <Expression> Comma <ExpressionList>
    Rule_Expressionlist = 526 '<ExpressionList> ::= <Expression>
    ''' <summary>
    ''' This ladder has the same shape as rules 477 to 488 but uses &lt;Expression&gt; operands. For
    ''' 10 - 4 - 3, rule 528 reduces for 10 - 4 and then for the result minus 3, which gives 3. For
    ''' 8 - 6 / 2, rule 531 reduces 6 / 2 before rule 528, which gives 5.
    ''' </summary>
    Rule_Expression_Plus = 527 '<Expression> ::= <Expression> Plus <MultExpression>
    Rule_Expression_Minus = 528 '<Expression> ::= <Expression> Minus <MultExpression>
    Rule_Expression = 529 '<Expression> ::= <MultExpression>
    Rule_Multexpression_Times = 530 '<MultExpression> ::= <Expression> Times <UnaryExp>
    Rule_Multexpression_Div = 531 '<MultExpression> ::= <MultExpression> Div <UnaryExp>
    Rule_Multexpression_Percent = 532 '<MultExpression> ::= <MultExpression> Percent <UnaryExp>
    Rule_Multexpression = 533 '<MultExpression> ::= <UnaryExp>
    ''' <summary>
    ''' The prefix operators recurse to the right, the same as rules 485 to 487.
    ''' </summary>
    Rule_Unaryexp_Minus = 534 '<UnaryExp> ::= Minus <UnaryExp>
    Rule_Unaryexp_Plus = 535 '<UnaryExp> ::= Plus <UnaryExp>
    Rule_Unaryexp_Tilde = 536 '<UnaryExp> ::= Tilde <UnaryExp>
    Rule_Unaryexp = 537 '<UnaryExp> ::= <Value>
    Rule_Collation_Collate = 538 '<Collation> ::= Collate
    Rule_Optionalcollation = 539 '<OptionalCollation> ::= <Collation>
    Rule_Optionalcollation2 = 540 '<OptionalCollation> ::=
    Rule_Collationname_Identifier = 541 '<CollationName> ::= Identifier
    Rule_Collationname_Default = 542 '<CollationName> ::= Default
    Rule_Columnfilterclause_Where_Lparen_Rparen = 543 '<ColumnFilterClause> ::= Where Lparen <PredicateConcat> Rparen
    Rule_Columnfilterclause_Case_Lparen_Rparen = 544 '<ColumnFilterClause> ::= CaseWhen_With Lparen <PredicateConcat> Rparen
    Rule_Columnfilterclause_Filter_Lparen_Rparen = 545 '<ColumnFilterClause> ::= Filter Lparen <PredicateConcat> Rparen
    Rule_Columnfilterclause = 546 '<ColumnFilterClause> ::=
    Rule_Additionaltable_Using_Lparen_Rparen = 547 '<AdditionalTable> ::= Using Lparen <FromTableList> Rparen
    Rule_Additionaltable = 548 '<AdditionalTable> ::= OptionalJoinKeyword <FromTable>
    Rule_Emptyableexpressionorpredicatelist = 549 '<EmptyableExpressionOrPredicateList> ::= <Lparen> <OptionalComma> <Rparen>
    Rule_Emptyableexpressionorpredicatelist2 = 550 '<EmptyableExpressionOrPredicateList> ::= <Lparen> <ExpressionOrPredicateList> <Rparen>
    Rule_Expressionorpredicatelist = 551 '<ExpressionOrPredicateList> ::= <ExpressionOrPredicate>
    Rule_Expressionorpredicatelist_Comma = 552 '<ExpressionOrPredicateList> ::= <ExpressionOrPredicate> Comma <ExpressionOrPredicateList>
    ''' <summary>
    ''' The expression is at 2, As at 3 and &lt;Type&gt; at 4.
    ''' </summary>
    Rule_Specialfunction_Cast_Lparen_As_Rparen = 553 '<SpecialFunction> ::= Cast Lparen <Expression> As <Type> Rparen
    ''' <summary>
    ''' Convert reverses that order: &lt;Type&gt; is at 2 and the expression at 4.
    ''' </summary>
    Rule_Specialfunction_Convert_Lparen_Comma_Rparen = 554 '<SpecialFunction> ::= Convert Lparen <Type> Comma <Expression> Rparen
    ''' <summary>
    ''' Rules 555 to 557 take one, two or three arguments, at positions 2, 4 and 6.
    ''' </summary>
    Rule_Specialfunction_Lparen_Rparen = 555 '<SpecialFunction> ::= <Format> Lparen <ExpressionOrRows> Rparen
    Rule_Specialfunction_Lparen_Comma_Rparen = 556 '<SpecialFunction> ::= <Format> Lparen <ExpressionOrRows> Comma <ExpressionOrRows> Rparen
    Rule_Specialfunction_Lparen_Comma_Comma_Rparen = 557 '<SpecialFunction> ::= <Format> Lparen <ExpressionOrRows> Comma <ExpressionOrRows> Comma <ExpressionOrRows> Rparen
    ''' <summary>
    ''' Any Identifier followed by parentheses reduces here, with the name at 0 and the arguments at
    ''' 2.
    ''' </summary>
    Rule_Specialfunction_Lparen_Rparen2 = 558 '<SpecialFunction> ::= Identifier Lparen <ExpressionOrRows> Rparen
    Rule_Specialfunction = 559 '<SpecialFunction> ::= <SpecialFunctionName> <Value>
    Rule_Specialfunctionname_Left = 560 '<SpecialFunctionName> ::= Left
    Rule_Specialfunctionname_Right = 561 '<SpecialFunctionName> ::= Right
    Rule_Specialfunctionname_Replace = 562 '<SpecialFunctionName> ::= Replace
    Rule_Optionalover = 563 '<OptionalOver> ::= <OptionalOver2>
    Rule_Optionalover2 = 564 '<OptionalOver2> ::= <Over>
    ''' <summary>
    ''' &lt;OverDefinition&gt; is at 2.
    ''' </summary>
    Rule_Over_Over_Lparen_Rparen = 565 '<Over> ::= Over Lparen <OverDefinition> Rparen
    ''' <summary>
    ''' &lt;PartitionList&gt; and &lt;Framing&gt; both have empty forms (rules 574 and 583), so
    ''' Over() still gives an &lt;OverDefinition&gt; with two children.
    ''' </summary>
    Rule_Overdefinition = 566 '<OverDefinition> ::= <PartitionList> <Framing>
    Rule_Dbfunction = 567 '<DbFunction> ::= <DbFunctionName> <Value> <OptionalOver>
    ''' <summary>
    ''' The StringLiteral is at 2, and the two expressions are at 4 and 6.
    ''' </summary>
    Rule_Dbfunction2 = 568 '<DbFunction> ::= Dateadd Lparen StringLiteral Comma <ExpressionOrRows> Comma <ExpressionOrRows> Rparen
    Rule_String_agg_String_agg_Lparen_Rparen = 569 '<DbFunctionName> ::= String_agg
    Rule_Withingroup_Within_Group_Lparen_Order_By_Rparen = 570 '<WithinGroup> ::= within_Group Lparen order_By <OrderList> Rparen
    Rule_Withingroup = 571 '<WithinGroup> ::=
    Rule_Partitionlist = 572 '<PartitionList> ::= <PartitionWord> <OptionalBy> <ColumnNameList>
    ''' <summary>
    ''' &lt;Cell&gt; is at 2, &lt;SortType&gt; at 3, Comma at 4 and &lt;ColumnNameList&gt; at 5. In
    ''' rule 572 the list is at 2. &lt;OptionalBy&gt; keeps position 1 even when it is empty.
    ''' </summary>
    Rule_Partitionlist2 = 573 '<PartitionList> ::= <PartitionWord> <OptionalBy> <Cell> <SortType> Comma <ColumnNameList>
    Rule_Partitionlist3 = 574 '<PartitionList> ::=
    Rule_Partitionword_Partition = 575 '<PartitionWord> ::= Partition
    Rule_Optionalby_By = 576 '<OptionalBy> ::= by
    Rule_Optionalby = 577 '<OptionalBy> ::=
    Rule_Framing = 578 '<Framing> ::= <FrameType> <FrameRange>
    Rule_Framing_Previous_Rows = 579 '<Framing> ::= Previous_Rows
    Rule_Framing_All_Rows = 580 '<Framing> ::= All_Rows
    Rule_Framing_Next_Row = 581 '<Framing> ::= Next_Row
    Rule_Framing_Previous_Row = 582 '<Framing> ::= Previous_Row
    Rule_Framing2 = 583 '<Framing> ::=
    Rule_Frametype_Rows = 584 '<FrameType> ::= Rows
    Rule_Frametype_Range = 585 '<FrameType> ::= Range
    Rule_Framerange = 586 '<FrameRange> ::= <Start>
    ''' <summary>
    ''' The two bounds are at 1 and 3.
    ''' </summary>
    Rule_Framerange2 = 587 '<FrameRange> ::= Between <Bound> And <Bound>
    Rule_Start = 588 '<Start> ::= <Bound>
    Rule_Between_Between_And = 589 '<Between> ::= Between <Bound> And <Bound>
    Rule_Bound_Unbounded_Preceding = 590 '<Bound> ::= Unbounded Preceding
    ''' <summary>
    ''' In rules 591 and 593 the number comes first, so in 3 Preceding, 3 is read from 0 and the
    ''' direction comes from the token at 1.
    ''' </summary>
    Rule_Bound_Integerliteral_Preceding = 591 '<Bound> ::= IntegerLiteral Preceding
    Rule_Bound_Current_Row = 592 '<Bound> ::= Current_Row
    Rule_Bound_Integerliteral_Following = 593 '<Bound> ::= IntegerLiteral Following
    Rule_Bound_Unbounded_Following = 594 '<Bound> ::= Unbounded Following
    ''' <summary>
    ''' Case is at 0, &lt;CaseType&gt; at 1, &lt;CaseWhenList&gt; at 2, &lt;CaseElse&gt; at 3 and
    ''' End at 4. &lt;CaseType&gt; and &lt;CaseElse&gt; can be empty (rules 600 and 606).
    ''' </summary>
    Rule_Case_Case_End = 595 '<Case> ::= Case <CaseType> <CaseWhenList> <CaseElse> End
    Rule_Case_Iflparen_Rparen = 596 '<Case> ::= Iflparen <Predicate> Rparen
    Rule_Case_Iflparen_Comma_Rparen = 597 '<Case> ::= Iflparen <Predicate> Comma <Expression> Rparen
    ''' <summary>
    ''' In rules 596 to 598 the predicate is at 1, and the expressions are at 3 and 5.
    ''' </summary>
    Rule_Case_Iflparen_Comma_Comma_Rparen = 598 '<Case> ::= Iflparen <Predicate> Comma <Expression> Comma <Expression> Rparen
    Rule_Casetype = 599 '<CaseType> ::= <Expression>
    Rule_Casetype2 = 600 '<CaseType> ::=
    Rule_Casewhenlist = 601 '<CaseWhenList> ::= <CaseWhen> <CaseWhenList2>
    Rule_Casewhenlist2 = 602 '<CaseWhenList2> ::= <CaseWhenList>
    ''' <summary>
    ''' The predicate is at 1 and the result at 3.
    ''' </summary>
    Rule_Casewhen_When_Then = 603 '<CaseWhen> ::= When <Predicate> Then <Expression>
    ''' <summary>
    ''' Value adds a leading token, so the compared expression is at 2 and the result at 4.
    ''' </summary>
    Rule_Casewhen_Value_When = 604 '<CaseWhen> ::= Value When <Expression> Then <Expression>
    Rule_Caseelse_Else = 605 '<CaseElse> ::= <Else>
    Rule_Caseelse = 606 '<CaseElse> ::=
    Rule_Tdfunctionname_Td = 607 '<TdFunctionName> ::= Td
    Rule_Tdfunctionname_Ytd = 608 '<TdFunctionName> ::= <YtdFunctionName>
    Rule_Tdfunctionname_Qtd = 609 '<TdFunctionName> ::= <QtdFunctionName>
    Rule_Tdfunctionname_Mtd = 610 '<TdFunctionName> ::= <MtdFunctionName>
    ''' <summary>
    ''' Rules 611 to 616 are single tokens, so the rule number alone identifies the function.
    ''' </summary>
    Rule_Iiffunction_Iif = 611 '<IifFunction> ::= Iif
    Rule_Iiffunction_Sumif = 612 '<IifFunction> ::= Sumif
    Rule_Iiffunction_Maxif = 613 '<IifFunction> ::= Maxif
    Rule_Iiffunction_Minif = 614 '<IifFunction> ::= Minif
    Rule_Iiffunction_Countif = 615 '<IifFunction> ::= Countif
    Rule_Iiffunction_Avgif = 616 '<IifFunction> ::= Avgif
    ''' <summary>
    ''' &lt;Style&gt; comes in three shapes: Comma with a value at 1, a bare Comma, or nothing.
    ''' </summary>
    Rule_Style_Comma_Integerliteral = 617 '<Style> ::= Comma <Integervalue>
    Rule_Style_Comma = 618 '<Style> ::= Comma
    Rule_Style = 619 '<Style> ::=
    Rule_Functionargumentsoptional = 620 '<FunctionArgumentsOptional> ::= <FunctionArgumentsOptional2>
    Rule_Functionargumentsoptional2 = 621 '<FunctionArgumentsOptional2> ::= <FunctionArguments>
    ''' <summary>
    ''' &lt;FunctionWord&gt; is at 0, &lt;Distinct&gt; at 2 and the arguments at 3. Position 2 is
    ''' filled by rule 624 when Distinct is not written.
    ''' </summary>
    Rule_Functionarguments_Lparen_Rparen = 622 '<FunctionArguments> ::= <FunctionWord> Lparen <Distinct> <ExpressionOrRows> Rparen
    Rule_Distinct_Distinct = 623 '<Distinct> ::= Distinct
    Rule_Distinct = 624 '<Distinct> ::=
    Rule_Argumentlist_Comma = 625 '<ArgumentList> ::= <ArgumentItem> Comma <ArgumentList>
    Rule_Argumentlist = 626 '<ArgumentList> ::= <ArgumentItem>
    ''' <summary>
    ''' An empty argument list reduces this rule with no children.
    ''' </summary>
    Rule_Argumentlist2 = 627 '<ArgumentList> ::=
    Rule_Argumentitem = 628 '<ArgumentItem> ::= <Expression>
    ''' <summary>
    ''' The expression is at 2.
    ''' </summary>
    Rule_Argumentitem_Eq = 629 '<ArgumentItem> ::= <ColumnAlias> Eq <Expression>
    Rule_Windowargument = 630 '<WindowArgument> ::= <Expression>
    ''' <summary>
    ''' In rules 631 and 632 the loop variables are at 2, In at 3 and the source at 4.
    ''' </summary>
    Rule_Foreachclause_For_Each = 631 '<ForEachClause> ::= For Each <EmptyableExpressionList> In <ExpressionOrRows>
    Rule_Foreachclause = 632 '<ForEachClause> ::= For Each <ColumnNameList> In <ExpressionOrRows>
    ''' <summary>
    ''' If is at 0, the predicate at 1, Then at 2, the statements at 3 and &lt;Semi&gt; at 4.
    ''' </summary>
    Rule_Soloifstm_If = 633 '<SoloIfStm> ::= If <Predicate> Then <SqlStms> <Semi>
    ''' <summary>
    ''' &lt;Else&gt; is at 4 and can be either an else branch with statements (rule 635) or just an
    ''' end (rule 636).
    ''' </summary>
    Rule_Ifelsestm_If = 634 '<IfElseStm> ::= If <Predicate> <Then> <SqlStms> <Else>
    Rule_Else_Else = 635 '<Else> ::= Else <SqlStms> <Semi>
    Rule_Else = 636 '<Else> ::= <End>
    ''' <summary>
    ''' While is at 0, the predicate at 1, &lt;Do&gt; at 2, the body at 3 and &lt;Until&gt; at 4.
    ''' </summary>
    Rule_Whilestm_While = 637 '<WhileStm> ::= While <Predicate> <Do> <SqlStms> <Until>
    Rule_Breakstm_Break = 638 '<BreakStm> ::= Break Semi
    ''' <summary>
    ''' The table is at 2, the limit at 3, the &lt;WhereClause&gt; at 4 and Semi at 5. The limit and
    ''' the where clause can both be empty (rules 469 and 418).
    ''' </summary>
    Rule_Deletefromstm_Delete_From = 639 '<DeleteFromStm> ::= Delete From <TableName> <OptionalAdditionalLimitAdvanced> <WhereClause> Semi
    ''' <summary>
    ''' The target is at 1, &lt;JoinList&gt; at 2 and &lt;WhereClause&gt; at 3.
    ''' </summary>
    Rule_Deleteetlstm_Delete = 640 '<DeleteETLStm> ::= Delete <SourceOrTarget2> <JoinList> <WhereClause>
    ''' <summary>
    ''' The target is at 2.
    ''' </summary>
    Rule_Truncatestm_Truncate_Table = 641 '<TruncateStm> ::= Truncate Table <SourceOrTarget2> Semi
    ''' <summary>
    ''' The table is at 1, &lt;TableColumns&gt; at 2 and &lt;Select&gt; at 3.
    ''' </summary>
    Rule_Insertansistm_Insert = 642 '<InsertAnsiStm> ::= Insert <TableName> <TableColumns> <Select>
    Rule_Insertvalues_Values_Lparen_Rparen = 643 '<InsertValues> ::= Values Lparen <ExpressionList> Rparen
    Rule_Insertvalues = 644 '<InsertValues> ::= <Rows>
    ''' <summary>
    ''' into is at 1, the table at 2, the column list at 3, &lt;Rows&gt; at 4 and Semi at 5.
    ''' </summary>
    Rule_Insertrawstm_Insert_Raw = 645 '<InsertRawStm> ::= Insert_Raw into <TableName> <Emptyableexpressionlist> <Rows> Semi
    Rule_Insertifnewstm_Insert_If_New = 646 '<InsertIfNewStm> ::= Insert_If_New <SourceOrTarget2> MultExpression Semi
    ''' <summary>
    ''' Rules 647 and 648 have the same shape and nonterminal, so only the rule number tells
    ''' Insert_Overwrite from DeleteAndInsert. The target is at 1 and the select at 2.
    ''' </summary>
    Rule_Insertoverwritestm_Insert_Overwrite = 647 '<InsertOverwriteStm> ::= Insert_Overwrite <SourceOrTarget2> <SelectStm> Semi
    Rule_Insertoverwritestm_Deleteandinsert = 648 '<InsertOverwriteStm> ::= DeleteAndInsert <SourceOrTarget2> <SelectStm> Semi
    ''' <summary>
    ''' into is at 1, the table at 2 and the select at 3.
    ''' </summary>
    Rule_Updatesetstm_Update_Set = 649 '<UpdateSetStm> ::= Update_Set into <TableName> <SelectStm> Semi
    ''' <summary>
    ''' Rules 650 to 652 have the same shape, with the target at 1 and the select at 2. Only the
    ''' rule number tells them apart.
    ''' </summary>
    Rule_Updatestm_Update = 650 '<UpdateStm> ::= Update <SourceOrTarget2> <SelectStm> Semi
    Rule_Updatestm_Updateall = 651 '<UpdateStm> ::= UpdateAll <SourceOrTarget2> <SelectStm> Semi
    Rule_Updatestm_Updatehistory = 652 '<UpdateStm> ::= UpdateHistory <SourceOrTarget2> <SelectStm> Semi
    ''' <summary>
    ''' Merge is at 0, &lt;EtlBasicOptions&gt; at 1, Into at 2, the target at 3, As at 4,
    ''' &lt;TableName&gt; at 5, Using at 6, the source at 7, On at 8, the join expression at 9, When
    ''' at 10, and then &lt;WhenMatched&gt;, &lt;WhenMatchedAnd&gt;, &lt;WhenNotMatched&gt; and
    ''' &lt;WhenNotMatchedBySource&gt; at 11 to 14. Those four can be empty (rules 672, 674, 676 and
    ''' 678). The action at 15 has no empty form.
    ''' </summary>
    Rule_Mergeansistm_Merge_Using_On = 653 '<MergeAnsiStm> ::= Merge <EtlBasicOptions> Into <SourceOrTarget2> As <TableName> Using <SourceOrTarget4> On <ExpressionAdvanced> When <WhenMatched> <WhenMatchedAnd> <WhenNotMatched> <WhenNotMatchedBySource> <WhenNotMatchedBySourceAction>
    ''' <summary>
    ''' This rule has nine children. &lt;Into&gt; at 4 and the flags &lt;NoAudit&gt;, &lt;NoBk&gt;
    ''' and &lt;NoAlter&gt; at 6 to 8 can each reduce empty (rules 684, 664, 666 and 668) and keep
    ''' their slots.
    ''' </summary>
    Rule_Mergestm_Merge = 654 '<MergeStm> ::= <Merge> <EtlBasicOptions> <EtlInsertBasicOptions> <OptionalKey> <Into> <SourceOrTarget2> <NoAudit> <NoBk> <NoAlter>
    Rule_Etlbasicoptions = 655 '<EtlBasicOptions> ::= <MergeType>
    Rule_Etlinsertbasicoptions = 656 '<EtlInsertBasicOptions> ::= <TableAsAlias> <OptionalIdentity> <KeyColumns>
    Rule_Optionalkey = 657 '<OptionalKey> ::= <OptionalKey2> <KeyColumns>
    Rule_Optionalkey2 = 658 '<OptionalKey2> ::=
    ''' <summary>
    ''' The column list is at 2 here and at 1 in rule 660, which has no parentheses.
    ''' </summary>
    Rule_Keycolumns_Key_Lparen_Rparen = 659 '<KeyColumns> ::= Key Lparen <ConstraintColumnList> Rparen
    Rule_Keycolumns_Key = 660 '<KeyColumns> ::= Key <ConstraintColumnList>
    ''' <summary>
    ''' The expression is at 2.
    ''' </summary>
    Rule_Optionalidentity_Lparen_Rparen = 661 '<OptionalIdentity> ::= identity Lparen <ExpressionOrRows> Rparen
    Rule_Optionalidentity = 662 '<OptionalIdentity> ::=
    Rule_Noaudit_No_audit = 663 '<NoAudit> ::= No_audit
    Rule_Noaudit = 664 '<NoAudit> ::=
    Rule_Nobk_No_bk = 665 '<NoBk> ::= No_bk
    Rule_Nobk = 666 '<NoBk> ::=
    Rule_Noalter_No_alter = 667 '<NoAlter> ::= No_alter
    Rule_Noalter = 668 '<NoAlter> ::=
    Rule_Tableasalias = 669 '<TableAsAlias> ::= <TableName> <TableAlias>
    ''' <summary>
    ''' As adds a child, so the alias is at 2. In rule 669 it is at 1.
    ''' </summary>
    Rule_Tableasalias_As = 670 '<TableAsAlias> ::= <TableName> As <TableAliasName>
    ''' <summary>
    ''' &lt;WhenMatchedAnd&gt; is at 0, Then at 1, Update at 2, Set at 3 and the assignment
    ''' expression at 4.
    ''' </summary>
    Rule_Whenmatched_Whenmatched_Then_Update_Set = 671 '<WhenMatched> ::= <WhenMatchedAnd> Then Update Set <MultExpressionAdvanced>
    Rule_Whenmatched = 672 '<WhenMatched> ::=
    Rule_Whenmatchedand_And = 673 '<WhenMatchedAnd> ::= And <PredicateAdvanced>
    Rule_Whenmatchedand = 674 '<WhenMatchedAnd> ::=
    ''' <summary>
    ''' The column names are at 3 and the values at 7.
    ''' </summary>
    Rule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen = 675 '<WhenNotMatched> ::= WhenNotMatchedThen insert Lparen <PropertyNameList> Rparen values Lparen <EmptyableExpressionList> Rparen
    Rule_Whennotmatched = 676 '<WhenNotMatched> ::=
    Rule_Whennotmatchedbysource_Whennotmatchedbysource_Then = 677 '<WhenNotMatchedBySource> ::= WhenNotMatchedBySource Then
    Rule_Whennotmatchedbysource = 678 '<WhenNotMatchedBySource> ::=
    Rule_Whennotmatchedbysourceaction_Update_Set = 679 '<WhenNotMatchedBySourceAction> ::= Update Set <MultExpressionAdvanced>
    Rule_Whennotmatchedbysourceaction_Delete = 680 '<WhenNotMatchedBySourceAction> ::= Delete
    Rule_All_All = 681 '<All> ::= All
    Rule_All = 682 '<All> ::=
    Rule_Into_Into = 683 '<Into> ::= Into
    Rule_Into = 684 '<Into> ::=
    Rule_Partition_Partition_Lparen_Rparen = 685 '<Partition> ::= Partition Lparen <ExpressionList> Rparen
    Rule_Optionalpartition = 686 '<OptionalPartition> ::= <OptionalPartition2>
    Rule_Optionalpartition2 = 687 '<OptionalPartition2> ::= <Partition>
    ''' <summary>
    ''' Both middle children can be empty (rules 236 and 348), so From followed directly by Dot
    ''' still reduces this rule with four children.
    ''' </summary>
    Rule_Optionalfrom_From = 688 '<OptionalFrom> ::= From <OptionalDatabaseName> <OptionalTableAliasName> Dot
    Rule_Optionalfrom = 689 '<OptionalFrom> ::=
    Rule_Source = 690 '<Source> ::= <FromTable>
    Rule_Source_Lparen_Rparen = 691 '<Source> ::= Lparen <ExpressionList> Rparen
    Rule_Source2 = 692 '<Source> ::= <ExpressionOrPredicate>
    Rule_Declarevirtualprocedure_Declare_Virtual_Procedure = 693 '<DeclareVirtualProcedure> ::= Declare Virtual Procedure
    Rule_Declarevirtualview_Declare_Virtual_View = 694 '<DeclareVirtualView> ::= Declare Virtual View
    Rule_Dropviewstm_Drop_View = 695 '<DropViewStm> ::= Drop View <IfExists> <ViewName>
    ''' <summary>
    ''' The view name is at 2, doublecolon at 3, the query at 4 and Semi at 5.
    ''' </summary>
    Rule_Createviewstm_Create_View = 696 '<CreateViewStm> ::= Create View <ViewName> doublecolon <Query> Semi
    Rule_View = 697 '<View> ::= <DeclareVirtualView> <ViewContent>
    Rule_Viewcontent = 698 '<ViewContent> ::= Begin <SqlStms> End
    Rule_Viewcontent2 = 699 '<ViewContent> ::= <TaggedSqlStm>
    Rule_Viewname_Identifier = 700 '<ViewName> ::= Identifier
    ''' <summary>
    ''' Drop puts Eq between the name and the value, so the value is at 3 and the target at 5.
    ''' </summary>
    Rule_Dropextendedpropertystm_Drop_Extended_Property_On = 701 '<DropExtendedPropertyStm> ::= Drop <ExtendedPropertyName> Eq <ExtendedPropertyValue> On <ExtendedPropertyTarget>
    ''' <summary>
    ''' Create has no Eq of its own: the value is at 2 and the target at 4. The value itself starts
    ''' with As or Eq (rules 703 and 704).
    ''' </summary>
    Rule_Createextendedpropertystm_Create_Extended_Property_On = 702 '<CreateExtendedPropertyStm> ::= Create <ExtendedPropertyName> <ExtendedPropertyValue> On <ExtendedPropertyTarget>
    ''' <summary>
    ''' This rule recurses on its own nonterminal, so each leading As wraps one more reduction of it
    ''' around the inner value.
    ''' </summary>
    Rule_Extendedpropertyvalue_As = 703 '<ExtendedPropertyValue> ::= As <ExtendedPropertyValue>
    Rule_Extendedpropertyvalue = 704 '<ExtendedPropertyValue> ::= Eq <ExtendedPropertyValue2>
    Rule_Extendedpropertyvalue2 = 705 '<ExtendedPropertyValue2> ::= <Value>
    Rule_Extendedpropertytarget_Procedure = 706 '<ExtendedPropertyTarget> ::= Procedure <ProcedureName>
    Rule_Extendedpropertytarget_Table = 707 '<ExtendedPropertyTarget> ::= Table <TableName>
    ''' <summary>
    ''' The table is at 2 and the column at 4.
    ''' </summary>
    Rule_Extendedpropertytarget_Column_Lparen_Rparen = 708 '<ExtendedPropertyTarget> ::= Column Lparen <TableName> Comma <ColumnName> Rparen
    Rule_Extendedpropertytarget_Database = 709 '<ExtendedPropertyTarget> ::= Database
    Rule_Extendedpropertyname_Identifier = 710 '<ExtendedPropertyName> ::= Identifier
    Rule_Dropprocedurestm_Drop_Procedure = 711 '<DropProcedureStm> ::= Drop Procedure <ProcedureName>
    ''' <summary>
    ''' The name is at 1, &lt;ProcedureParams&gt; at 3, doublecolon at 5, the query at 6 and Semi at
    ''' 7.
    ''' </summary>
    Rule_Createprocedurestm_Create_Procedure = 712 '<CreateProcedureStm> ::= Create <ProcedureName> Lparen <ProcedureParams> Rparen doublecolon <Query> Semi
    Rule_Procedure = 713 '<Procedure> ::= create <ProcedureName> <OptionalTypeList> <OptionalReturns> <ProcedureBody>
    Rule_Optionalprocedurename = 714 '<OptionalProcedureName> ::= <ProcedureName> <ProcedureParams>
    Rule_Optionalprocedurename2 = 715 '<OptionalProcedureName> ::=
    ''' <summary>
    ''' The type list is at 1, the four logger blocks at 2 to 5, the statements at 6 and end at 7.
    ''' The type list can be empty (rule 733).
    ''' </summary>
    Rule_Procedurebody = 716 '<ProcedureBody> ::= begin <OptionalTypeList> <ProcedureInit> <ProcedureFinalizization> <StatementInit> <StatementFinalizization> <SqlStms> end
    Rule_Procedurebody2 = 717 '<ProcedureBody> ::= '=' <Query> semi
    Rule_Procedurebody3 = 718 '<ProcedureBody> ::= keepUpperCase Uri
    Rule_Procedureparams_Lparen_Rparen = 719 '<ProcedureParams> ::= Lparen <ParameterList> Rparen
    Rule_Procedureparams = 720 '<ProcedureParams> ::=
    Rule_Procedurename_Identifier = 721 '<ProcedureName> ::= Identifier
    Rule_Procedurename_Load = 722 '<ProcedureName> ::= Load
    Rule_Functionname_Identifier = 723 '<FunctionName> ::= Identifier
    ''' <summary>
    ''' The name is at 0, the type at 1, &lt;Output&gt; at 2 and &lt;Default&gt; at 3.
    ''' </summary>
    Rule_Withoutlogger_Without_Logger = 724 '<WithoutLogger> ::= without_logger
    ''' <summary>
    ''' &lt;Output&gt; is written first here, so the name moves to 1 and the type to 2.
    ''' </summary>
    Rule_Withoutlogger = 725 '<WithoutLogger> ::=
    Rule_Parameterlist_Comma = 726 '<ParameterList> ::= <Parameter> Comma <ParameterList>
    Rule_Parameterlist = 727 '<ParameterList> ::= <Parameter>
    ''' <summary>
    ''' A parameter list with no parameters reduces this rule with no children.
    ''' </summary>
    Rule_Parameterlist2 = 728 '<ParameterList> ::=
    Rule_Typelist_Comma = 729 '<TypeList> ::= <Type> Comma <TypeList>
    Rule_Typelist = 730 '<TypeList> ::= <Type>
    Rule_Typelist2 = 731 '<TypeList> ::=
    Rule_Optionaltypelist_Lparen_Rparen = 732 '<OptionalTypeList> ::= Lparen <TypeList> Rparen
    Rule_Optionaltypelist = 733 '<OptionalTypeList> ::=
    Rule_Optionalreturns_Returns = 734 '<OptionalReturns> ::= returns <TypeList>
    Rule_Optionalreturns = 735 '<OptionalReturns> ::=
    Rule_Parameter = 736 '<Parameter> ::= <ColumnName> <Type> <Output> <Default>
    Rule_Parameter2 = 737 '<Parameter> ::= <Output> <ColumnName> <Type>
    Rule_Output_Out = 738 '<Output> ::= out
    Rule_Output_Output = 739 '<Output> ::= output
    Rule_Output = 740 '<Output> ::=
    Rule_As_As = 741 '<As> ::= as
    ''' <summary>
    ''' With rules 741 to 743, the word may be as, Is or absent, and all three fill the same slot.
    ''' </summary>
    Rule_As_Is = 742 '<As> ::= Is
    Rule_As = 743 '<As> ::=
    Rule_Defaultvalue_Eq = 744 '<DefaultValue> ::= <Eq> <Value>
    Rule_Defaultvalue = 745 '<DefaultValue> ::=
    Rule_Dropfunctionstm_Drop_Function = 746 '<DropFunctionStm> ::= Drop Function <FunctionName>
    ''' <summary>
    ''' The name is at 1, the parameters at 3, Returns at 5, &lt;Type&gt; at 6, doublecolon at 7,
    ''' the query at 8 and Semi at 9.
    ''' </summary>
    Rule_Createfunctionstm_Create_Function = 747 '<CreateFunctionStm> ::= Create <FunctionName> Lparen <ProcedureParams> Rparen Returns <Type> doublecolon <Query> Semi
    Rule_Function_Lparen_Rparen_Returns = 748 '<Function> ::= <FunctionName> Lparen <ParameterList> Rparen Returns <TypeList> <As> <FunctionBody>
    ''' <summary>
    ''' This rule differs from rule 748 only by the Table token at 5, where rule 748 has a
    ''' &lt;TypeList&gt;. &lt;FunctionBody&gt; is at 7 in both.
    ''' </summary>
    Rule_Function_Lparen_Rparen_Returns_Table = 749 '<Function> ::= <FunctionName> Lparen <ParameterList> Rparen Returns Table <As> <FunctionBody>
    Rule_Returnstm_Return = 750 '<ReturnStm> ::= return <Query> Semi
    Rule_Returnstm_Return2 = 751 '<ReturnStm> ::= return <DmlOrDdl> Semi
    ''' <summary>
    ''' The four logger blocks are at 2 to 5, then one &lt;DeclarationStm&gt; at 6,
    ''' &lt;ReturnStm&gt; at 7 and End at 8.
    ''' </summary>
    Rule_Functionbody = 752 '<FunctionBody> ::= Begin <OptionalTypeList> <ProcedureInit> <ProcedureFinalizization> <StatementInit> <StatementFinalizization> <DeclarationStm> <ReturnStm> End
    Rule_Functionbody2 = 753 '<FunctionBody> ::= '=' <Query> semi
    Rule_Functionbody3 = 754 '<FunctionBody> ::= '=' <Ddl> semi
    Rule_Declarelogger_Declare_Semi = 755 '<DeclareLogger> ::= Declare <Logger> Semi
    ''' <summary>
    ''' &lt;Default&gt; is at 0 and can be empty (rule 758). The logger name is at 3, the parameters
    ''' at 4, &lt;CloudParameterInit&gt; at 6 and the clause list at 7.
    ''' </summary>
    Rule_Logger_Logger = 756 '<Logger> ::= <Default> Logger dot <LoggerName> <OptionalParameterList> Begin <CloudParameterInit> <LoggerClauseList> End
    Rule_Default_Default = 757 '<Default> ::= Default
    Rule_Default = 758 '<Default> ::=
    Rule_Loggername_Identifier = 759 '<LoggerName> ::= Identifier
    Rule_Optionalparameterlist_Lparen_Rparen = 760 '<OptionalParameterList> ::= Lparen <ParameterList> Rparen
    Rule_Optionalparameterlist = 761 '<OptionalParameterList> ::=
    Rule_Loggerclauselist = 762 '<LoggerClauseList> ::= <LoggerClauseList2>
    Rule_Loggerclauselist2 = 763 '<LoggerClauseList2> ::= <LoggerClause>
    Rule_Loggerclause_Begin_End = 764 '<LoggerClause> ::= Begin <ClauseType> <Init> <DurationExpression> <Else> <Finalizization>
    Rule_Clausetype = 765 '<ClauseType> ::= Document
    Rule_Clausetype2 = 766 '<ClauseType> ::= Email
    Rule_Clausetype3 = 767 '<ClauseType> ::= Crono
    Rule_Clausetype4 = 768 '<ClauseType> ::= <Console>
    ''' <summary>
    ''' Rules 769 to 772 have the same nine-child shape: &lt;As&gt; 0, &lt;Logger&gt; 1, Dot 2,
    ''' Procedure or Statement 3, Dot 4, Initialization or Finalization 5, Begin 6, the statements 7
    ''' and End 8. Only the tokens at 3 and 5 differ.
    ''' </summary>
    Rule_Procedureinit_Procedure = 769 '<ProcedureInit> ::= <As> <Logger> Dot Procedure Dot Initialization Begin <SqlStms> End
    Rule_Procedurefinalizization_Procedure = 770 '<ProcedureFinalizization> ::= <As> <Logger> Dot Procedure Dot Finalization Begin <SqlStms> End
    Rule_Statementinit_Statement = 771 '<StatementInit> ::= <As> <Logger> Dot Statement Dot Initialization Begin <SqlStms> End
    Rule_Statementfinalizization_Statement = 772 '<StatementFinalizization> ::= <As> <Logger> Dot Statement Dot Finalization Begin <SqlStms> End
    ''' <summary>
    ''' In rules 773 and 774 the statements are at 3.
    ''' </summary>
    Rule_Initialization_Initialization = 773 '<Initialization> ::= Dot Initialization Begin <SqlStms> End
    Rule_Finalization_Finalization = 774 '<Finalization> ::= Dot Finalization Begin <SqlStms> End
    Rule_Declarestm_Declare = 775 '<DeclareStm> ::= Declare <VariableDeclarationList>
    Rule_Variabledeclaration = 776 '<VariableDeclaration> ::= <VariableName> <Type>
    ''' <summary>
    ''' The value is at 3, after the type.
    ''' </summary>
    Rule_Variabledeclaration_Eq = 777 '<VariableDeclaration> ::= <VariableName> <Type> Eq <ExpressionOrRows>
    ''' <summary>
    ''' This form has no type, so its value is at 2.
    ''' </summary>
    Rule_Variabledeclaration_Eq2 = 778 '<VariableDeclaration> ::= <VariableName> Eq <TextLiteralValue>
    Rule_Variabledeclarationlist_Comma = 779 '<VariableDeclarationList> ::= <VariableDeclaration> Comma <VariableDeclarationList>
    Rule_Variabledeclarationlist = 780 '<VariableDeclarationList> ::= <VariableDeclaration>
    Rule_Onoff_On = 781 '<OnOff> ::= On
    Rule_Onoff_Off = 782 '<OnOff> ::= Off
    Rule_Onoff = 783 '<OnOff> ::=
    ''' <summary>
    ''' Set Eq takes one value at 2. Rule 785 takes an assignment list at 1.
    ''' </summary>
    Rule_Setstm_Set = 784 '<SetStm> ::= Set Eq <ExpressionOrRows>
    Rule_Setstm_Set2 = 785 '<SetStm> ::= Set <VariableAssignmentList>
    Rule_Variablename_Identifier = 786 '<VariableName> ::= Identifier
    ''' <summary>
    ''' &lt;ProcedureName&gt; is at 1, &lt;Top&gt; at 2 and the parameters at 3.
    ''' </summary>
    Rule_Executestm = 787 '<ExecuteStm> ::= <ExecuteWord> <ProcedureName> <Top> <ExecParams>
    ''' <summary>
    ''' The leading Eq and result list shift everything by two places: the procedure name is at 3
    ''' and the parameters at 5.
    ''' </summary>
    Rule_Executestm_Eq = 788 '<ExecuteStm> ::= Eq <EmptyableExpressionOrPredicateList> <ExecuteWord> <ProcedureName> <Top> <ExecParams>
    Rule_Executeword_Execute = 789 '<ExecuteWord> ::= execute
    Rule_Executeword_Exec = 790 '<ExecuteWord> ::= Exec
    Rule_Execparams_Comma = 791 '<ExecParams> ::= <ExecParam> Comma <ExecParams>
    Rule_Execparams = 792 '<ExecParams> ::= <ExecParam>
    ''' <summary>
    ''' A &lt;Paging&gt; can take the place of the parameter list.
    ''' </summary>
    Rule_Execparams2 = 793 '<ExecParams> ::= <Paging>
    Rule_Execparam = 794 '<ExecParam> ::= <ColumnNameOrExpr>
    ''' <summary>
    ''' The value is at 2.
    ''' </summary>
    Rule_Execparam_Eq = 795 '<ExecParam> ::= <ColumnNameOrExpr> Eq <PredicateConcat>
    ''' <summary>
    ''' The table is at 2 and the column list at 4.
    ''' </summary>
    Rule_Createtablestm_Create_Table_Lparen_Rparen = 796 '<CreateTableStm> ::= Create Table <TableName> by <CreateColumnList> Rparen
    ''' <summary>
    ''' This form creates a table with its name at 2 and no columns.
    ''' </summary>
    Rule_Createtablestm_Create_Table = 797 '<CreateTableStm> ::= Create Table <TableName> Semi
    ''' <summary>
    ''' &lt;IfExists&gt; can be empty (rule 803), and the table stays at 3 either way.
    ''' </summary>
    Rule_Droptablestm_Drop_Table = 798 '<DropTableStm> ::= Drop Table <IfExists> <TableName>
    Rule_Oralterorreplace_Or_Alter = 799 '<OrAlterOrReplace> ::= Or_Alter
    Rule_Oralterorreplace_Or_Replace = 800 '<OrAlterOrReplace> ::= Or_Replace
    Rule_Oralterorreplace = 801 '<OrAlterOrReplace> ::=
    Rule_Ifexists_If_Exists = 802 '<IfExists> ::= if_Exists
    Rule_Ifexists = 803 '<IfExists> ::=
    Rule_Ifnotexists_If_Not_Exists = 804 '<IfNotExists> ::= if_Not_Exists
    Rule_Ifnotexists = 805 '<IfNotExists> ::=
    ''' <summary>
    ''' This list is right-recursive, so the last column definition reduces first.
    ''' </summary>
    Rule_Createcolumnlist_Comma = 806 '<CreateColumnList> ::= <CreateColumn> Comma <CreateColumnList>
    Rule_Createcolumnlist = 807 '<CreateColumnList> ::= <CreateColumn>
    Rule_Createcolumn = 808 '<CreateColumn> ::= <ColumnDefinition>
    Rule_Createcolumn2 = 809 '<CreateColumn> ::= <TableConstraint>
    Rule_Tableconstraint_Constraint = 810 '<TableConstraint> ::= <OptionalConstraintName> <TableConstraintDefinition> <ConstraintColumnList> <OptionalForeignKey>
    ''' <summary>
    ''' The index name is at 2 and can be empty (rule 904). The table is at 5, the unparenthesised
    ''' column list at 6, &lt;PartialIndex&gt; at 7, &lt;IncludeIndexColumns&gt; at 8 and Semi at 9.
    ''' </summary>
    Rule_Tableconstraint_Index = 811 '<TableConstraint> ::= <IfNotExistsOrReplace> Index <OptionalIndexName> <UniqueConstraint> On <TableName> <ConstraintColumnList> <PartialIndex> <IncludeIndexColumns> Semi
    Rule_Tableconstraint = 812 '<TableConstraint> ::= <OptionalConstraintName> <TableConstraintDefinition> <ConstraintColumnList> <OptionalForeignKey>
    Rule_Optionalconstraintname = 813 '<OptionalConstraintName> ::= <OptionalConstraintName2>
    Rule_Optionalconstraintname2 = 814 '<OptionalConstraintName>
    Rule_Constraintname_Identifier = 815 '<ConstraintName> ::= Identifier
    Rule_Tableconstraintdefinition = 816 '<TableConstraintDefinition> ::=
    Rule_Tableconstraintdefinition2 = 817 '<TableConstraintDefinition> ::= <Foreign_Key>
    Rule_Tableconstraintdefinition3 = 818 '<TableConstraintDefinition> ::= <UniqueConstraint>
    Rule_Tableconstraintdefinition4 = 819 '<TableConstraintDefinition> ::= <Check_Constraint>
    Rule_Columndefinition = 820 '<ColumnDefinition> ::= <CreateColumnDefinition>
    Rule_Createcolumndefinition = 821 '<CreateColumnDefinition> ::= <ColumnName> <OptionalType> <OptionalConstraintList>
    ''' <summary>
    ''' As adds one child, so &lt;OptionalType&gt; is at 2 and the constraints are at 3, one place
    ''' later than in rule 821.
    ''' </summary>
    Rule_Createcolumndefinition_As = 822 '<CreateColumnDefinition> ::= <ColumnName> As <OptionalType> <OptionalConstraintList>
    Rule_Optionaltype = 823 '<OptionalType> ::= <Type>
    Rule_Optionaltype2 = 824
    Rule_Optionalconstraintlist = 825 '<OptionalConstraintList> ::= <OptionalConstraintList2>
    Rule_Optionalconstraintlist2 = 826 '<OptionalConstraintList2> ::= ConstraintList>
    Rule_Constraintlist = 827 '<ConstraintList> ::= <ColumnConstraint> <OptionalConstraintList>
    Rule_Constraintlist2 = 828 '<ConstraintList>
    Rule_Checkconstraint_Check_Lparen_Rparen = 829 '<CheckConstraint> ::= Check Lparen <Value> Rparen
    Rule_Columnconstraint = 830 '<ColumnConstraint> ::= <NullNotNull>
    Rule_Columnconstraint2 = 831 '<ColumnConstraint> ::= <DefaultConstraint>
    Rule_Columnconstraint3 = 832 '<ColumnConstraint> ::= <DefaultColumnConstraint>
    Rule_Columnconstraint4 = 833 '<ColumnConstraint> ::= <IdentityConstraint>
    Rule_Columnconstraint5 = 834 '<ColumnConstraint> ::= <UniqueConstraint>
    Rule_Columnconstraint6 = 835 '<ColumnConstraint> ::= <CheckConstraint>
    Rule_Nullnotnull_Null = 836 '<NullNotNull> ::= Null
    Rule_Nullnotnull_Not_Null = 837 '<NullNotNull> ::= Not_Null
    Rule_Identityconstraint_Identity = 838 '<IdentityConstraint> ::= identity
    ''' <summary>
    ''' The two values are at 2 and 4. identity(-1, 1) reduces rule 841 for -1 and rule 843 for 1.
    ''' </summary>
    Rule_Identityconstraint_Identity_Lparen_Comma_Rparen = 839 '<IdentityConstraint> ::= identity Lparen <IntegerValue> Comma <IntegerValue> Rparen
    Rule_Identityconstraint_Auto_increment = 840 '<IdentityConstraint> ::= Auto_increment
    ''' <summary>
    ''' In rules 841 and 842 the sign and the literal are separate children, at 0 and 1, so the
    ''' value for rule 841 has to be negated in this reduction.
    ''' </summary>
    Rule_Integervalue_Minus_Integerliteral = 841 '<IntegerValue> ::= Minus IntegerLiteral
    Rule_Integervalue_Plus_Integerliteral = 842 '<IntegerValue> ::= Plus IntegerLiteral
    Rule_Integervalue_Integerliteral = 843 '<IntegerValue> ::= IntegerLiteral
    Rule_Defaultconstraint_Default = 844 '<DefaultConstraint> ::= Default <Value>
    ''' <summary>
    ''' &lt;ClusteredType&gt; can be empty (rule 851), so a uniqueness rule with no clustering
    ''' keyword still reduces with two children.
    ''' </summary>
    Rule_Uniqueconstraint = 845 '<UniqueConstraint> ::= <UniqueType> <ClusteredType>
    Rule_Uniquetype_Primary_Key = 846 '<UniqueType> ::= Primary_Key
    Rule_Uniquetype_Unique = 847 '<UniqueType> ::= Unique
    Rule_Uniquetype_Nonunique = 848 '<UniqueType> ::= Nonunique
    Rule_Clusteredtype_Clustered = 849 '<ClusteredType> ::= Clustered
    Rule_Clusteredtype_Nonclustered = 850 '<ClusteredType> ::= Nonclustered
    Rule_Clusteredtype = 851 '<ClusteredType> ::=
    Rule_Constraintcolumns_Lparen_Rparen = 852 '<ConstraintColumns> ::= Lparen <ConstraintColumnList> Rparen
    Rule_Constraintcolumns = 853 '<ConstraintColumns> ::= <ConstraintColumnList>
    Rule_Foreignconstraint_References = 854 '<ForeignConstraint> ::= References <TableName> <ReferencedColumns>
    Rule_Referencedcolumns = 855 '<ReferencedColumns> ::= <ConstraintColumns>
    Rule_Defaultcolumnconstraint_For = 856 '<DefaultColumnConstraint> ::= For <ConstraintColumns>
    ''' <summary>
    ''' The local columns are at 2 and the referenced table at 5.
    ''' </summary>
    Rule_Optionalforeignkey_Foreign_Key_Lparen_Rparen = 857 '<OptionalForeignKey> ::= <Foreign_Key> Lparen <ConstraintColumnList> Rparen References <TableName>
    Rule_Optionalforeignkey = 858 '<OptionalForeignKey> ::=
    Rule_Optionalcolumnnamelist_Lparen_Rparen = 859 '<OptionalColumnNameList> ::= Lparen <ColumnNameList> Rparen
    Rule_Optionalcolumnnamelist = 860 '<OptionalColumnNameList> ::=
    Rule_Constraintcolumnlist_Comma = 861 '<ConstraintColumnList> ::= <ConstraintColumn> Comma <ConstraintColumnList>
    Rule_Constraintcolumnlist = 862 '<ConstraintColumnList> ::= <ConstraintColumn>
    Rule_Constraintcolumn = 863 '<ConstraintColumn> ::= <ColumnName> <OptionalOrder>
    ''' <summary>
    ''' The table is at 2, the check choice at 3 and &lt;WithCheckOrNoCheck&gt; at 6, which can be
    ''' empty (rule 869). Semi is at 7.
    ''' </summary>
    Rule_Altertableallconstraintsstm_Alter_Table_Constraint_All = 864 '<AlterTableAllConstraintsStm> ::= Alter Table <TableName> <CheckOrNoCheck> Constraint All <WithCheckOrNoCheck> Semi
    Rule_Checkornocheck_Check = 865 '<CheckOrNoCheck> ::= Check
    Rule_Checkornocheck_Nocheck = 866 '<CheckOrNoCheck> ::= NoCheck
    Rule_Withcheckornocheck_With_Check = 867 '<WithCheckOrNoCheck> ::= With_Check
    Rule_Withcheckornocheck_With_Nocheck = 868 '<WithCheckOrNoCheck> ::= With_NoCheck
    Rule_Withcheckornocheck = 869 '<WithCheckOrNoCheck> ::=
    Rule_Ondelete_On_Delete = 870 '<OnDelete> ::= on_delete <OnDeleteOption>
    Rule_Ondelete = 871 '<OnDelete> ::=
    Rule_Ondeleteoption_Cascade = 872 '<OnDeleteOption> ::= Cascade
    Rule_Ondeleteoption_Set_Null = 873 '<OnDeleteOption> ::= SetNull
    Rule_Ondeleteoption_Set_Default = 874 '<OnDeleteOption> ::= SetDefault
    Rule_Ondeleteoption_Noaction = 875 '<OnDeleteOption> ::= Noaction
    ''' <summary>
    ''' The table is at 2, the alteration at 3, the column at 4 and &lt;OnDelete&gt; at 5, which can
    ''' be empty (rule 871).
    ''' </summary>
    Rule_Altertablestm_Alter_Table = 876 '<AlterTableStm> ::= Alter Table <TableName> <TableAlteration> <CreateColumn> <OnDelete>
    Rule_Tablealteration_Add = 877 '<TableAlteration> ::= Add
    Rule_Tablealteration_Alter_Column = 878 '<TableAlteration> ::= Alter Column
    Rule_Tablealteration_Drop_Column = 879 '<TableAlteration> ::= Drop_Column
    Rule_Tablealteration_Drop_Constraint = 880 '<TableAlteration> ::= Drop_Constraint
    Rule_Tablealteration_Drop_Index = 881 '<TableAlteration> ::= DropIndex
    ''' <summary>
    ''' The column list is at 2.
    ''' </summary>
    Rule_Tablealteration_Lparen_Rparen = 882 '<TableAlteration> ::= <IfNotExistsOrReplace> Lparen <CreateColumnList> Rparen
    Rule_Ifnotexistsorreplace_If_Not_Exists = 883 '<IfNotExistsOrReplace> ::= if_Not_Exists
    Rule_Ifnotexistsorreplace_Or_Replace = 884 '<IfNotExistsOrReplace> ::= Or_Replace
    Rule_Ifnotexistsorreplace = 885 '<IfNotExistsOrReplace> ::=
    Rule_Username_Identifier = 886 '<UserName> ::= Identifier
    Rule_Createschemastm_Create_Schema = 887 '<CreateSchemaStm> ::= Create Schema <IfNotExistsOrReplace> <SchemaName>
    ''' <summary>
    ''' The schema name is at 3 in both rules 887 and 888. Rule 888 adds Authorization at 4 and the
    ''' user at 5.
    ''' </summary>
    Rule_Createschemastm_Create_Schema_Authorization = 888 '<CreateSchemaStm> ::= Create Schema <IfNotExistsOrReplace> <SchemaName> Authorization <UserName>
    Rule_Schemaname_Identifier = 889 '<SchemaName> ::= Identifier
    Rule_Dropschemastm_Drop_Schema = 890 '<DropSchemaStm> ::= Drop Schema <IfExists> <SchemaName>
    Rule_Executedynamicstm_Execute_Lparen_Rparen = 891 '<ExecuteDynamicStm> ::= Execute Lparen <ExpressionOrRows> Rparen
    Rule_Executedynamicsqlstm_Execute_Dynamic = 892 '<ExecuteDynamicSqlStm> ::= Execute_Dynamic
    Rule_Printstm_Print = 893 '<PrintStm> ::= Print <Value>
    Rule_Assertstm_Assert = 894 '<AssertStm> ::= Assert <Value> <AssertElse>
    Rule_Assertelse = 895 '<AssertElse> ::= <RaiseStm>
    Rule_Assertelse2 = 896 '<AssertElse> ::=
    Rule_Assertexists_Exists = 897 '<AssertExists> ::= Exists <TableName> <OptionalTableAliasName> Semi
    Rule_That_That = 898 '<That> ::= that
    Rule_That = 899 '<That> ::=
    Rule_Ororelse_Or = 900 '<OrOrElse> ::= Or
    Rule_Ororelse_Else = 901 '<OrOrElse> ::= else
    Rule_Assertsnowflakestm_Assert_Snowflake = 902 '<AssertSnowflakeStm> ::= Assert_Snowflake
    Rule_Optionalindexname = 903 '<OptionalIndexName> ::= <IndexName>
    Rule_Optionalindexname2 = 904 '<OptionalIndexName> ::=
    Rule_Indexname_Identifier = 905 '<IndexName> ::= Identifier
    Rule_Dropindexstm_Drop_Index_On = 906 '<DropIndexStm> ::= DropIndex <IndexName> On <TableName> Semi
    ''' <summary>
    ''' The index name is at 2 and the table at 5. Here the column list is parenthesised, at 7,
    ''' unlike rule 811, and &lt;PartialIndex&gt; and &lt;IncludeIndexColumns&gt; follow at 9 and
    ''' 10.
    ''' </summary>
    Rule_Createindexstm_Create_Index_On_Lparen_Rparen = 907 '<CreateIndexStm> ::= <OrReplace> Index <OptionalIndexName> <Unique> On <TableName> Lparen <SimpleColumnList> Rparen <PartialIndex> <IncludeIndexColumns> Semi
    Rule_Unique_Unique = 908 '<Unique> ::= Unique <ClusteredType>
    Rule_Unique = 909 '<Unique> ::=
    Rule_Orreplace_Or_Replace = 910 '<OrReplace> ::= Or_Replace
    Rule_Orreplace = 911 '<OrReplace> ::=
    Rule_Includeindexcolumns_Include_Lparen_Rparen = 912 '<IncludeIndexColumns> ::= Include Lparen <ConstraintColumnList> Rparen
    Rule_Includeindexcolumns = 913 '<IncludeIndexColumns> ::=
    Rule_Partialindex_Where = 914 '<PartialIndex> ::= Where <Predicate>
    Rule_Partialindex = 915 '<PartialIndex> ::=
    Rule_Dbname_Identifier = 916 '<DbName> ::= Identifier
    ''' <summary>
    ''' In rules 917 and 918 the database name is at 3. In rule 919 it is at 2, followed by the
    ''' alteration at 3.
    ''' </summary>
    Rule_Createdatabasestm_Create_Database = 917 '<CreateDatabaseStm> ::= Create Database <IfNotExistsOrReplace> <DbName>
    Rule_Dropdatabasestm_Drop_Database = 918 '<DropDatabaseStm> ::= Drop Database <IfExists> <DbName>
    Rule_Alterdatabasestm_Alter_Database = 919 '<AlterDatabaseStm> ::= Alter Database <DbName> <DatabaseAlteration>
    ''' <summary>
    ''' The parameter is at 1, the value at 2 and the termination at 3, which can be empty (rule
    ''' 927).
    ''' </summary>
    Rule_Databasealteration = 920 '<DatabaseAlteration> ::= Set <DatabaseParameter> <DatabaseParameterValue> <AlterDatabaseTermination>
    Rule_Databasealteration_Set_Semi = 921 '<DatabaseAlteration> ::= Set Semi
    Rule_Databaseparameter_Identifier = 922 '<DatabaseParameter> ::= Identifier
    Rule_Databaseparametervalue_On = 923 '<DatabaseParameterValue> ::= On
    Rule_Databaseparametervalue_Off = 924 '<DatabaseParameterValue> ::= Off
    Rule_Databaseparametervalue = 925 '<DatabaseParameterValue> ::= StringLiteral
    Rule_Alterdatabasetermination_With = 926 '<AlterDatabaseTermination> ::= With <Termination>
    Rule_Alterdatabasetermination = 927 '<AlterDatabaseTermination> ::=
    Rule_Termination_No_wait = 928 '<Termination> ::= No_wait
    Rule_Termination_Rollback_Immediate = 929 '<Termination> ::= Rollback_Immediate
    Rule_Usedatabasestm_Use = 930 '<UseDatabaseStm> ::= Use <DbName>
    Rule_Killstm_Kill = 931 '<KillStm> ::= Kill StringLiteral
    ''' <summary>
    ''' The name is at 2, &lt;WithoutLogger&gt; at 5 and can be empty (rule 725), and the property
    ''' list is at 6.
    ''' </summary>
    Rule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen = 932 '<CreateLinkedServerStm> ::= Create_Linkedserver <Eq> <TableName> With Lparen <WithoutLogger> <PropertyAssigmentList> Rparen
    ''' <summary>
    ''' Here &lt;Eq&gt; comes after the table, so the table is at 1 and the index list at 3.
    ''' </summary>
    Rule_Updatestatisticsstm_Updatestatistics = 933 '<UpdateStatisticsStm> ::= UpdateStatistics <TableName> <Eq> <OptionalIndexList> <FullScanOption>
    Rule_Indexlist_Comma = 934 '<IndexList> ::= <ColumnName> Comma <IndexList>
    Rule_Indexlist = 935 '<IndexList> ::= <ColumnName>
    Rule_Optionalindexlist_Lparen_Rparen = 936 '<OptionalIndexList> ::= Lparen <IndexList> Rparen
    Rule_Optionalindexlist = 937 '<OptionalIndexList> ::=
    Rule_Fullscanoption_Withfullscan = 938 '<FullScanOption> ::= WithFullScan
    Rule_Fullscanoption = 939 '<FullScanOption> ::=
    Rule_Login_Identifier = 940 '<Login> ::= Identifier
    Rule_Role_Identifier = 941 '<Role> ::= Identifier
    ''' <summary>
    ''' Rules 942 to 952 each have an &lt;Eq&gt; at 1, so the login, user or role name is at 2.
    ''' </summary>
    Rule_Createloginstm_Create_Login_With = 942 '<CreateLoginStm> ::= Create_Login <Eq> <Login> <With>
    Rule_Createuserstm_Create_User = 943 '<CreateUserStm> ::= Create_User <Eq> <Login> <UserLogin> <AsUserRole>
    Rule_Userlogin_Without_Login = 944 '<UserLogin> ::= Without_Login
    Rule_Userlogin_For_Login = 945 '<UserLogin> ::= For_Login <Login>
    Rule_Userlogin_With = 946 '<UserLogin> ::= <With>
    Rule_Asuserrole_As = 947 '<AsUserRole> ::= As <UserRole>
    Rule_Asuserrole = 948 '<AsUserRole> ::=
    Rule_Alteruserstm_Alter_User_With = 949 '<AlterUserStm> ::= Alter_User <Eq> <UserName> With <PropertyAssigmentList>
    Rule_Dropuserstm_Drop_User = 950 '<DropUserStm> ::= Drop_User <Eq> <UserName> <IfExists>
    Rule_Droploginstm_Drop_Login = 951 '<DropLoginStm> ::= Drop_Login <Eq> <Login> <IfExists>
    ''' <summary>
    ''' The two roles are at 2 and 4.
    ''' </summary>
    Rule_Alterrolestm_Alter_Role_Add_Member = 952 '<AlterRoleStm> ::= Alter_Role <Eq> <Role> add_Member <Role>
    ''' <summary>
    ''' The workflow name is at 2, the parameters at 3, the type list at 5, &lt;As&gt; at 6,
    ''' &lt;WaitMode&gt; at 7, &lt;ErrorMode&gt; at 8 and the item list at 10. &lt;As&gt;,
    ''' &lt;WaitMode&gt; and &lt;ErrorMode&gt; can each be empty.
    ''' </summary>
    Rule_Workflow_Lparen_Rparen = 953 '<Workflow> ::= <WorkflowType> Lparen <WorkflowName> ParameterList Rparen <TypeList> <As> <WaitMode> <ErrorMode> begin <WorkflowItemList> end
    Rule_Workflowname = 954 '<WorkflowName> ::= <StringValue>
    ''' <summary>
    ''' This rule is left-recursive, so for "a" + "b" + "c", rule 954 reduces for "a" and this rule
    ''' then reduces twice in source order.
    ''' </summary>
    Rule_Workflowname2 = 955 '<WorkflowName> ::= <WorkflowName> plus <StringValue>
    Rule_Workflowtype_Workflow = 956 '<WorkflowType> ::= workflow
    Rule_Workflowtype_Parallel = 957 '<WorkflowType> ::= workflow_Parallel
    Rule_Workflowtype_Async = 958 '<WorkflowType> ::= workflow_Async
    Rule_Waitmode_Nowait_Global = 959 '<WaitMode> ::= NoWait_Global
    Rule_Waitmode_Nowait = 960 '<WaitMode> ::= NoWait
    Rule_Waitmode = 961 '<WaitMode> ::=
    Rule_Errormode_On_Error_Continue = 962 '<ErrorMode> ::= On_Error_Continue
    Rule_Errormode_On_Error_Stop = 963 '<ErrorMode> ::= On_Error_Stop
    Rule_Errormode = 964 '<ErrorMode> ::=
    Rule_Workflowitem = 965 '<WorkflowItem> ::= <WorkflowElement>
    Rule_Workflowitem_Wait = 966 '<WorkflowItem> ::= wait
    ''' <summary>
    ''' The success item is at 2 and the fail item at 4. Both are full &lt;WorkflowItem&gt;s, so a
    ''' branch can nest another element.
    ''' </summary>
    Rule_Workflowelement = 967 '<WorkflowElement> ::= <WorkflowElement2> success <WorkflowItem> fail <WorkflowItem>
    Rule_Workflowelement_Procedure = 968 '<WorkflowElement> ::= Procedure <ProcedureName> <WorkflowExecParams>
    ''' <summary>
    ''' The same nonterminal appears at 0 and at 2, so only its position tells the two
    ''' &lt;CloudParameterInit&gt; children apart.
    ''' </summary>
    Rule_Workflowelement2 = 969 '<WorkflowElement> ::= <CloudParameterInit> <LoggerClauseList> <CloudParameterInit>
    ''' <summary>
    ''' The leading Eq and list add two children compared with rule 968: the procedure name is at 3
    ''' and its parameters at 4, and those parameters can be empty (rule 972).
    ''' </summary>
    Rule_Workflowelement3 = 970 '<WorkflowElement> ::= Eq <EmptyableExpressionOrPredicateList> Procedure <ProcedureName> <WorkflowExecParams>
    Rule_Workflowexecparams_Lparen_Rparen = 971 '<WorkflowExecParams> ::= Lparen <ExpressionOrRows> Rparen
    Rule_Workflowexecparams = 972 '<WorkflowExecParams> ::=
    ''' <summary>
    ''' This list is right-recursive, so the last workflow item reduces first.
    ''' </summary>
    Rule_Workflowitemlist_Comma = 973 '<WorkflowItemList> ::= <WorkflowItem> Comma <WorkflowItemList>
    Rule_Workflowitemlist = 974 '<WorkflowItemList> ::= <WorkflowItem>
    Rule_Csv_Export_Csv_As = 975 '<Csv> ::= Export_Csv As
    Rule_Withoptionsoptional = 976 '<WithOptionsOptional> ::= <WithOptionsOptional2>
    Rule_Withoptionsoptional2 = 977 '<WithOptionsOptional2> ::= <WithOptions>
    Rule_Withoptions_With = 978 '<WithOptions> ::= With
    Rule_Withoptions_With_Lparen_Rparen = 979 '<WithOptions> ::= With Lparen <ParameterOptionList> Rparen
    Rule_Optionname_Identifier = 980 '<OptionName> ::= Identifier
    Rule_Optionname_Separator = 981 '<OptionName> ::= Separator
    Rule_Parameteroption = 982 '<ParameterOption> ::= <OptionName>
    ''' <summary>
    ''' The value is at 2. Rule 982 has no value at all.
    ''' </summary>
    Rule_Parameteroption_Eq = 983 '<ParameterOption> ::= <OptionName> Eq <Value>
    Rule_Parameteroptionlist_Comma = 984 '<ParameterOptionList> ::= <ParameterOption> Comma <ParameterOptionList>
    Rule_Parameteroptionlist = 985 '<ParameterOptionList> ::= <ParameterOption>
    Rule_Data = 986 '<Data> ::= <Data2>
    Rule_Data2 = 987 '<Data2> ::= <Dataset>
    Rule_Dataset_Dataset_Lparen_Rparen = 988 '<Dataset> ::= Dataset Lparen <DataAssigmentList> Rparen
    Rule_Dataassigmentlist_Comma = 989 '<DataAssigmentList> ::= <DataAssigment> Comma <DataAssigmentList>
    Rule_Dataassigmentlist = 990 '<DataAssigmentList> ::= <DataAssigment>
    Rule_Dataassigment_Eq = 991 '<DataAssigment> ::= <PropertyName> Eq <DataItem>
    Rule_Dataitemtype_Object = 992 '<DataItemType> ::= Object
    Rule_Dataitemtype_Value = 993 '<DataItemType> ::= Value
    Rule_Dataitemtype_Array = 994 '<DataItemType> ::= <Eq>
    Rule_Dataitemtype_List = 995 '<DataItemType> ::= List
    Rule_Dataitemtype_Get = 996 '<DataItemType> ::= Get
    ''' <summary>
    ''' The item kind comes from which of rules 992 to 996 reduced at position 0. The value is at 2.
    ''' </summary>
    Rule_Dataitem_Lparen_Rparen = 997 '<DataItem> ::= <DataItemType> Lparen <Value> Rparen
    Rule_Export_Export = 998 '<Export> ::= Export
    Rule_Exportexcel_Excel = 999 '<ExportExcel> ::= Excel
    Rule_Exceldataset_Comma = 1000 '<ExcelDataset> ::= <DataItem> Comma <ExcelDataset>
    Rule_Exceldataset = 1001 '<ExcelDataset> ::= <DataItem>
    ''' <summary>
    ''' The property name is at 0, the &lt;DataItem&gt; at 3 and the optional value or array at 5.
    ''' </summary>
    Rule_Datasettable_Lparen_Rparen = 1002 '<DatasetTable> ::= <PropertyName> by Lparen <DataItem> Comma <ValueOrArrayOptional> Rparen
    Rule_Run_Run = 1003 '<Run> ::= Run
    Rule_Cmd_Cmd = 1004 '<Cmd> ::= cmd
    Rule_Cmdliteral_Integerliteral = 1005 '<CmdLiteral> ::=  IntegerLiteral
    Rule_Cmdliteral_Hexliteral = 1006 '<CmdLiteral> ::=  HexLiteral
    Rule_Cmdliteral_Realliteral = 1007 '<CmdLiteral> ::=  RealLiteral
    Rule_Cmdliteral = 1008 '<CmdLiteral> ::= <TextLiteral>
    Rule_Cmdliteral_Booleanliteral = 1009 '<CmdLiteral> ::= BooleanLiteral
    Rule_Cmdliteral_Null = 1010 '<CmdLiteral> ::= Null
    Rule_Cmdliteral_Identifier = 1011 '<CmdLiteral> ::= Identifier
    Rule_Cmdliterallist = 1012 '<CmdLiteralList> ::= <CmdLiteral>
    ''' <summary>
    ''' This list has no separator and is right-recursive. For three literals, rule 1012 reduces for
    ''' the last one and rule 1013 for the other two, from the end back to the start.
    ''' </summary>
    Rule_Cmdliterallist2 = 1013 '<CmdLiteralList> ::= <CmdLiteral> <CmdLiteralList>
  End Enum

End Class
