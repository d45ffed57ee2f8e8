' Declares the abstract construction hooks that a concrete TemplateParser subclass must supply.
' Each hook takes a Token sequence and a Config and returns an untyped Object. The class inherits
' Parser, adds no fields or logic in this file, and cannot be instantiated itself. Any derived
' class that is not also MustInherit has to override every hook listed here before it will
' compile. All hooks share one signature, so what one returns and what another receives are linked
' only at runtime: an override and the code that consumes its Object result must agree on the
' concrete type.
Imports Sydadex.Sql.GoldParser
Partial Friend MustInherit Class TemplateParser
Inherits Parser
#Region "Rule-Token Construction Functions"
''' <summary>
''' Every hook in this region is Protected MustOverride. Only TemplateParser and its subclasses can
''' call it, and a concrete subclass that leaves any one out fails at compile time rather than at
''' runtime. Declaration order here has no effect on behaviour.
''' </summary>
Protected MustOverride Function CreateRule_Inicio(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Inicio_Sydadex_ hooks are separate members from CreateRule_Inicio. Overriding one of them
''' does not cover the others.
''' </summary>
Protected MustOverride Function CreateRule_Inicio_Sydadex_deserialize(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' None of the Inicio_Sydadex_ hooks has a body to call. A subclass that wants deserialize,
''' deserialize_into and clean_code to share logic must route them through a helper of its own.
''' </summary>
Protected MustOverride Function CreateRule_Inicio_Sydadex_deserialize_into(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Inicio_Sydadex_clean_code(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Programa and Programa2 have identical parameter lists, so they cannot be overloads of one name,
''' and the numeric suffix is what keeps them apart. Renaming either one also means changing the
''' matching Overrides in every subclass, or that subclass stops compiling.
''' </summary>
Protected MustOverride Function CreateRule_Programa(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Programa2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tokens is typed only as IEnumerable(Of Token). An override that needs a count or an element by
''' position has to enumerate the sequence itself. Nothing in this signature promises how many
''' tokens arrive or that there is at least one.
''' </summary>
Protected MustOverride Function CreateRule_Sqlstms(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstms2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' With Object as the return type, no compile-time check ties what one hook produces to what
''' another expects. If an override casts an incoming value to a specific class and a different hook
''' supplied something else, the mismatch shows up only as a runtime cast error.
''' </summary>
Protected MustOverride Function CreateRule_Deserializable(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Deserializable2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Stringvalue has two separate hooks, one per suffix. A subclass that wants the same result from
''' both must write it into each override, because neither declaration delegates to the other.
''' </summary>
Protected MustOverride Function CreateRule_Stringvalue_Stringliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Stringvalue_Textliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Textliteralvalue_Textliteral is the only Textliteralvalue member declared, unlike Stringvalue
''' just above with its two.
''' </summary>
Protected MustOverride Function CreateRule_Textliteralvalue_Textliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The _Comma and plain Stringlist hooks are distinct members. Overriding one provides no default
''' for the other, and how the pieces are combined into a list is decided wholly inside each
''' override.
''' </summary>
Protected MustOverride Function CreateRule_Stringlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Stringlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Literal family runs from Literal_Integerliteral through Literal2, eleven members, each
''' abstract on its own. Adding a new variant to this list forces every concrete subclass to add a
''' matching override before it builds again.
''' </summary>
Protected MustOverride Function CreateRule_Literal_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_Hexliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_Realliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' CreateRule_Literal with no suffix sits between suffixed variants; its position in the list
''' carries no meaning, since member order does not matter in Visual Basic.
''' </summary>
Protected MustOverride Function CreateRule_Literal(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_Dateliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_Booleanliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_File_content(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Object return type allows an override to return Nothing. A Nothing returned here cannot be
''' told apart, by type alone, from a Nothing returned by any other hook, so an override that needs
''' that distinction has to return a distinct object instead.
''' </summary>
Protected MustOverride Function CreateRule_Literal_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_Select_all(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal_Undefined(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literal2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The two Negativeliteral hooks carry no arithmetic in their declarations. How the leading sign is
''' combined with the number, and what happens when the magnitude does not fit the numeric type an
''' override picks, is decided entirely inside each override.
''' </summary>
Protected MustOverride Function CreateRule_Negativeliteral_Minus_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Negativeliteral_Minus_Realliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Expressionliteral family has four members: Expressionliteral, Expressionliteral2,
''' Expressionliteral_Plus and Expressionliteral3. The numeric suffixes only keep otherwise
''' identical names apart; nothing here links Expressionliteral3 to Expressionliteral2 or gives it a
''' place in a sequence.
''' </summary>
Protected MustOverride Function CreateRule_Expressionliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionliteral2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionliteral_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionliteral3(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Expressionliteraldefinition_Expression_Lparen_Rparen is a single member with no unsuffixed
''' partner. Its override is the only implementation of that name a subclass provides.
''' </summary>
Protected MustOverride Function CreateRule_Expressionliteraldefinition_Expression_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Expressiondefinition and Expressiondefinition2 share the signature, so a subclass must implement
''' both even if one simply forwards to the other.
''' </summary>
Protected MustOverride Function CreateRule_Expressiondefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressiondefinition2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The two Expressionlistvalue hooks differ in suffix, not in parameters. An override can tell
''' which form it is handling only from being the one called, since the signature carries no flag
''' for it.
''' </summary>
Protected MustOverride Function CreateRule_Expressionlistvalue_Expression_list_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionlistvalue_Lbrace_Rbrace(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Value family has six hooks: two with _Lparen_Rparen suffixes, then Value and Value2 through
''' Value4. Each can return a different concrete type, so any code that receives a Value result has
''' to be ready for whatever each of the six overrides produces.
''' </summary>
Protected MustOverride Function CreateRule_Value_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Value_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Value(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Value2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Value3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Value4(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Specialvalue, Specialvalue2, Specialvalue3 and Specialvalue4 are four independent abstract
''' members. Changing how one builds its result changes nothing in the other three.
''' </summary>
Protected MustOverride Function CreateRule_Specialvalue(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialvalue2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialvalue3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialvalue4(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Objectliteral family spans nine members, from the unsuffixed Objectliteral down to
''' Objectliteral_Lparen_Rparen. Several suffixes reuse words, such as Where and Directory, that
''' also appear in other families; those are separate members with separate overrides.
''' </summary>
Protected MustOverride Function CreateRule_Objectliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral_Object_type(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral_Directory(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral_Parameter_list_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Objectliteral_Where_Lparen_Rparen is unrelated at the language level to Selectstm_Select_Where
''' and Whereclause_Where further down. Each needs its own override, and changing one leaves the
''' others as they were.
''' </summary>
Protected MustOverride Function CreateRule_Objectliteral_Where_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectliteral_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Genericliteral and Genericliteral2 follow the same numeric-suffix pattern. Both must be
''' overridden, and either may return Nothing, because nothing in the declaration forbids it.
''' </summary>
Protected MustOverride Function CreateRule_Genericliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Genericliteral2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Listvalue_Lparen_Rparen has no unsuffixed sibling, while Emptyablelist right after it has two
''' unsuffixed forms.
''' </summary>
Protected MustOverride Function CreateRule_Listvalue_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Nothing in the Emptyablelist signatures guarantees that Tokens holds any element. An override
''' that reads a first token without checking for it throws when the sequence is empty.
''' </summary>
Protected MustOverride Function CreateRule_Emptyablelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Emptyablelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Objecttype_Identifier and Objecttype are separate hooks. The three Reservedtypes members that
''' follow have only suffixed forms and no unsuffixed Reservedtypes hook.
''' </summary>
Protected MustOverride Function CreateRule_Objecttype_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objecttype(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Reservedtypes_Snowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Reservedtypes_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Reservedtypes_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' List, List2 and List3 are three independent members. Literallist, Stringlist and the other
''' list-named hooks elsewhere in this class are distinct names, not overloads of List.
''' </summary>
Protected MustOverride Function CreateRule_List(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_List2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_List3(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Literallist_Comma and Literallist are a pair like Stringlist's. Each override receives its own
''' Tokens, and nothing here joins one call's result to the next; any accumulation across calls
''' depends on what the override returns and what it is given.
''' </summary>
Protected MustOverride Function CreateRule_Literallist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Literallist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Propertyname_Identifier, Propertyname and Reservedword_To are three separate hooks. Visual Basic
''' matches identifiers without regard to case, so an override spelled with different capitals still
''' binds, but one with different letters does not.
''' </summary>
Protected MustOverride Function CreateRule_Propertyname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Propertyname(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Reservedword_To(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Propertyassigment_Eq, Assigment, Assigment2 and the Assigmentlist pair use the spelling
''' Assigment. An override must match that spelling letter for letter or the compiler reports no
''' member to override.
''' </summary>
Protected MustOverride Function CreateRule_Propertyassigment_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assigment(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assigment2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assigmentlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assigmentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Object_Lparen_Rparen and Object are both abstract. The two Optionalassigmentlist forms that
''' follow are likewise separate, so an empty and a non-empty form each need an override.
''' </summary>
Protected MustOverride Function CreateRule_Object_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Object(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalassigmentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalassigmentlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dictionary_Dictionary_Lparen_Rparen is the only Dictionary member. Its override alone decides
''' what object represents a dictionary, and any code that consumes that result must cast to the
''' same type.
''' </summary>
Protected MustOverride Function CreateRule_Dictionary_Dictionary_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Variableassignmentlist and Variableassignment use the spelling with the letter n, while the
''' Assigment hooks above do not. They are unrelated members, and each override must use the exact
''' spelling of the member it replaces.
''' </summary>
Protected MustOverride Function CreateRule_Variableassignmentlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Variableassignmentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Variableassignment_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Expressionorrows and Expressionorrows2 share the signature. Whatever distinguishes the two forms
''' is expressed only by which hook is called.
''' </summary>
Protected MustOverride Function CreateRule_Expressionorrows(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionorrows2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Filelocation has two suffixed hooks, _Uri and _File, and the Filelocationorstring pair follows.
''' Filelocation_File is a different member from File, Fileid_File and Selectfile_File later on.
''' </summary>
Protected MustOverride Function CreateRule_Filelocation_Uri(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filelocation_File(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filelocationorstring(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filelocationorstring2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Typename_Identifier precedes the five Type hooks: Type, the two parenthesised integer forms,
''' Type_Lparenmaxrparen and Type2. Each returns its own Object, so a subclass that models types as
''' one class must build that class in all five overrides.
''' </summary>
Protected MustOverride Function CreateRule_Typename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Type(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Reading numbers from Tokens, and deciding what an out-of-range or malformed value does, belongs
''' wholly to these overrides. The declarations pass nothing but the tokens and the config.
''' </summary>
Protected MustOverride Function CreateRule_Type_Lparen_Integerliteral_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Type_Lparenmaxrparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Type2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalarray_Array and Optionalarray are separate hooks. A subclass cannot express "absent" by
''' leaving one unimplemented, because both are MustOverride.
''' </summary>
Protected MustOverride Function CreateRule_Optionalarray_Array(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalarray(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Taggedsqlstm comes first, then seven Sqlstm members (Sqlstm through Sqlstm7) and Sqlstm_Semi,
''' eight Sqlstm hooks in all. Adding an eighth numbered variant would need a new name such as
''' Sqlstm8 and a new override in every concrete subclass.
''' </summary>
Protected MustOverride Function CreateRule_Taggedsqlstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm6(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm7(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sqlstm_Semi(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Declareobject_Exclam is a single hook with no unsuffixed partner.
''' </summary>
Protected MustOverride Function CreateRule_Declareobject_Exclam(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Query and Query2 are independent. The numbers say nothing about precedence between the two.
''' </summary>
Protected MustOverride Function CreateRule_Query(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Query2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Dml family is the longest numbered run here, Dml through Dml19, nineteen members. Because
''' each is MustOverride, removing one from this list makes every existing Overrides of that name
''' fail to compile until it is deleted as well.
''' </summary>
Protected MustOverride Function CreateRule_Dml(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml6(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml7(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml8(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml9(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml10(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml11(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml12(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml13(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml14(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml15(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml16(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml17(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml18(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dml19(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Development through Development10 are ten independent abstract hooks. Sharing code among them
''' has to happen in the subclass, since none has an implementation here.
''' </summary>
Protected MustOverride Function CreateRule_Development(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development6(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development7(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development8(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development9(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Development10(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Declarationstm and Declarationstm2 are a plain pair. Both take the same arguments, so the suffix
''' is the only thing separating them.
''' </summary>
Protected MustOverride Function CreateRule_Declarationstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Declarationstm2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Ddl family has twelve members, Ddl through Ddl12. Like the Dml run, its numbers only tell
''' apart names with identical signatures.
''' </summary>
Protected MustOverride Function CreateRule_Ddl(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl6(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl7(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl8(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl9(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl10(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl11(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ddl12(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Createstm through Createstm9 are nine hooks. They are distinct from Createtablestm,
''' Createviewstm and the other Create-prefixed members later in the class.
''' </summary>
Protected MustOverride Function CreateRule_Createstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm6(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm7(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm8(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createstm9(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dmlorddl, Dmlorddl2 and Dmlorddl3 are three separate overrides a subclass must provide,
''' independent of the Dml and Ddl families above.
''' </summary>
Protected MustOverride Function CreateRule_Dmlorddl(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dmlorddl2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dmlorddl3(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Freesqlstm_Sql is the only Freesqlstm member.
''' </summary>
Protected MustOverride Function CreateRule_Freesqlstm_Sql(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Beginstm_Begin_End and Begintrystm_Begin_Try_End are separate hooks. A change in one has no
''' effect on the other, nor on the Loggerclause_Begin_End hook further down.
''' </summary>
Protected MustOverride Function CreateRule_Beginstm_Begin_End(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Begintrystm_Begin_Try_End(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Optionalcatch, Try and Catch pairs each put the suffixed form next to a plain one. The plain
''' forms are as abstract as the suffixed ones and need real overrides, even where a subclass only
''' returns Nothing from them.
''' </summary>
Protected MustOverride Function CreateRule_Optionalcatch_Begincatch_End(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcatch(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Try_Try(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Try(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Catch_Catch(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Catch(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Starttransactionstm has two suffixed hooks and no plain form. Commitstm_Commit and
''' Rollbackstm_Rollback are single hooks and unrelated to Termination_Rollback_Immediate later in
''' the class.
''' </summary>
Protected MustOverride Function CreateRule_Starttransactionstm_Start_Transaction(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Starttransactionstm_Begin_Transaction(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Commitstm_Commit(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Rollbackstm_Rollback(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Transaction_Transaction and Transaction are separate members; Starttransactionstm's suffixes do
''' not make either of them overrides of the other.
''' </summary>
Protected MustOverride Function CreateRule_Transaction_Transaction(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Transaction(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Throwstm_Throw and Raisestm_Raiserror_Lparen_Rparen are distinct hooks, and the Throwargument
''' pair is a third and fourth. Each override receives only its own Tokens, so any link between a
''' throw and its argument exists only through the Objects they exchange.
''' </summary>
Protected MustOverride Function CreateRule_Throwstm_Throw(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Raisestm_Raiserror_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Throwargument(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Throwargument2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Unionstm and Unionstm2 precede two Union hooks, _Union_All and _Union. These are not the same
''' members as Combineoptionjointype_Union_All or Resultset_Union_Lparen_Rparen, so editing one
''' leaves the others unchanged.
''' </summary>
Protected MustOverride Function CreateRule_Unionstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unionstm2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Union_Union_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Union_Union(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selectstm has five members: _Select, _Select_Semi, the unsuffixed Selectstm, _Select2 and
''' _Select_Where. The numeric suffix on _Select2 separates it from _Select only by name.
''' </summary>
Protected MustOverride Function CreateRule_Selectstm_Select(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Selectstm_Select_Semi(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Selectstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Selectstm_Select2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Selectstm_Select_Where(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The four Fromclause hooks (_From_Database, _From_Schema, _From and _From2) are independent. A
''' subclass that wants a common representation for all four must build it in each override.
''' </summary>
Protected MustOverride Function CreateRule_Fromclause_From_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fromclause_From_Schema(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fromclause_From(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fromclause_From2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionaldatabasename, Optionaldatabasename2 and Optionaldatabasename3 are three separate
''' members; the word Optional in the name does not make any of them optional to override.
''' </summary>
Protected MustOverride Function CreateRule_Optionaldatabasename(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaldatabasename2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaldatabasename3(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Customselect through Customselect7 are seven hooks. Each one's Object result can be a different
''' type, so code that receives any of them must handle all seven possibilities.
''' </summary>
Protected MustOverride Function CreateRule_Customselect(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Customselect2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Customselect3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Customselect4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Customselect5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Customselect6(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Customselect7(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selectcustomization_Lparen_Rparen is followed by three Cutomizationname hooks, spelled as
''' declared. Overrides must repeat that spelling exactly, or the compiler reports no member to
''' override.
''' </summary>
Protected MustOverride Function CreateRule_Selectcustomization_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Cutomizationname_Cronodollarfilesqlcontent(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Cutomizationname_Cronodollarassertions(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Cutomizationname_Cronodollarfilesystem(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columns_Times, Columns and Columns_Times_Comma are three members. They are distinct from
''' Informationtype_Columns, Itemtype_Columns and the Filecolumns and Tablecolumns hooks.
''' </summary>
Protected MustOverride Function CreateRule_Columns_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columns_Times_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tag_Ltlt_Gtgt and Tag are a pair; the plain form still needs an override of its own.
''' </summary>
Protected MustOverride Function CreateRule_Tag_Ltlt_Gtgt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tag(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columnnamelist has a _Comma and a plain form, and Columnname_Identifier is a single hook after
''' them. Optionalcolumnname, Optionalcolumnnamelist and Columnandalias later on are separate
''' members.
''' </summary>
Protected MustOverride Function CreateRule_Columnnamelist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnnamelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columnlist_Comma, Columnlist and the two Columnalias hooks are four independent overrides.
''' </summary>
Protected MustOverride Function CreateRule_Columnlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnalias(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnalias2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Column family has six members: Column, _Calculate, _Computed, _Idendifier (spelled as
''' declared), _Eq and Column2. Column_Calculate is a different member from Bundletype_Calculate and
''' Calculatecombine_Calculate.
''' </summary>
Protected MustOverride Function CreateRule_Column(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Column_Calculate(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Column_Computed(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Column_Idendifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Column_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Column2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Simplecolumn, Simplecolumnproperties and the Simplecolumnlist pair are independent of the Column
''' hooks above. Changing how Column builds its result does not change Simplecolumn.
''' </summary>
Protected MustOverride Function CreateRule_Simplecolumn(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Simplecolumnproperties(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Simplecolumnlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Simplecolumnlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columnproperties is a single unsuffixed hook with no numbered variants.
''' </summary>
Protected MustOverride Function CreateRule_Columnproperties(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Bundle_Bundle and Bundle precede five Bundletype members: _None, _Remove, _Function_Identifier,
''' _Calculate and the unsuffixed Bundletype.
''' </summary>
Protected MustOverride Function CreateRule_Bundle_Bundle(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bundle(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bundletype_None(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bundletype_Remove(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bundletype_Function_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bundletype_Calculate(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bundletype(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Nomerge_Nominusmerge, Nomerge and the two Defaultcombinevalue hooks form two suffixed-and-plain
''' pairs. Each plain form needs its own override.
''' </summary>
Protected MustOverride Function CreateRule_Nomerge_Nominusmerge(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Nomerge(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Defaultcombinevalue_Defaultminusvalue(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Defaultcombinevalue(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columnassigmentlist and Columnassigment use the spelling Assigment, like the earlier Assigment
''' hooks, and must be matched letter for letter.
''' </summary>
Protected MustOverride Function CreateRule_Columnassigmentlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnassigmentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnassigment_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Restriction_All, Restriction_Distinct and Restriction are three hooks. Restriction_Distinct is a
''' different member from Distinct_Distinct further down.
''' </summary>
Protected MustOverride Function CreateRule_Restriction_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Restriction_Distinct(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Restriction(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Top and Top2 are followed by five Topargument members, Topargument through Topargument5. The
''' Topargument numbers are independent of the Top numbers.
''' </summary>
Protected MustOverride Function CreateRule_Top(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Top2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Topargument(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Topargument2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Topargument3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Topargument4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Topargument5(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Rown_Row_Integerliteral, Skipn_Skip_Integerliteral and Topn_Top_Integerliteral are single hooks.
''' Turning the integer token into a number, including what an oversized or negative value does, is
''' left to each override.
''' </summary>
Protected MustOverride Function CreateRule_Rown_Row_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Skipn_Skip_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Topn_Top_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Duplicates_Duplicates has no plain partner, while Only and Percent each have a suffixed and a
''' plain form. Percent_Percent is unrelated to the _Percent hooks of Multexpression and
''' Multexpressionadvanced.
''' </summary>
Protected MustOverride Function CreateRule_Duplicates_Duplicates(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Only_Only(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Only(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Percent_Percent(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Percent(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Topover is a single hook.
''' </summary>
Protected MustOverride Function CreateRule_Topover(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Comparestm_Compare and Combinestm_Combine are single hooks, each followed by its own optional
''' parts: Combineby, Calculatecombine and Combineoptions, with a suffixed and a plain form each.
''' </summary>
Protected MustOverride Function CreateRule_Comparestm_Compare(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combinestm_Combine(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineby_By(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineby(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Calculatecombine_Calculate(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Calculatecombine(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineoptions_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineoptions(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Combineoptionjointype has four suffixed members and no plain form. They do not share code with
''' Jointype or Join below, even where the words match.
''' </summary>
Protected MustOverride Function CreateRule_Combineoptionjointype_Left_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineoptionjointype_Full_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineoptionjointype_Inner_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Combineoptionjointype_Union_All(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Rows has three suffixed members (_Rows_Lparen_Rparen, _Column and _Row) and no plain Rows hook.
''' Rows_Row is a different member from Row_Lparen_Rparen and Framing_Next_Row.
''' </summary>
Protected MustOverride Function CreateRule_Rows_Rows_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Rows_Column(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Rows_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Celllist, Row_Lparen_Rparen, the Rowlist pair, the Optionalcomma pair and the three Cell hooks
''' are all separate. Optionalcomma_Comma and Optionalcomma are two members, so an override can tell
''' a present comma from an absent one only by which of the two is called.
''' </summary>
Protected MustOverride Function CreateRule_Celllist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Celllist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Row_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Rowlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Rowlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcomma_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcomma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Cell(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Cell_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Cell2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selectintegers_Integers_Between_And is a single hook and is unrelated to Predicate_Between_And
''' or Between_Between_And.
''' </summary>
Protected MustOverride Function CreateRule_Selectintegers_Integers_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selectfile_File is followed by its optional parts, Withcolumnnames, Separator and Filecolumns,
''' each with a suffixed and a plain form, and by the Filecolumnlist and Filecolumn pairs.
''' </summary>
Protected MustOverride Function CreateRule_Selectfile_File(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withcolumnnames_With_Column_Names(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withcolumnnames(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Separator_Separator(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Separator(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filecolumns_Columns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filecolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filecolumnlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filecolumnlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filecolumn(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Filecolumn2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selectinformation_Information_In is followed by four Informationtype hooks with only suffixed
''' forms. Informationtype_Columns is distinct from the Columns hooks above.
''' </summary>
Protected MustOverride Function CreateRule_Selectinformation_Information_In(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Informationtype_Tables(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Informationtype_Columns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Informationtype_Routines(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Informationtype_Statements(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' CreateRule_File and Fileid_File are separate from Filelocation_File and Selectfile_File, even
''' though their names share the word File.
''' </summary>
Protected MustOverride Function CreateRule_File(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fileid_File(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selectdifferences_Differences_Lparen_Rparen and the two Differencesoptions hooks are
''' independent. Differencesoptions_With_All is unrelated to the All_All hook later.
''' </summary>
Protected MustOverride Function CreateRule_Selectdifferences_Differences_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Differencesoptions_With_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Differencesoptions(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Withstm_With and Withstm are a pair, followed by the Withlist pair and two
''' Withitem_Lparen_Rparen forms. Withstm_With is distinct from Combineoptions_With and the other
''' With-suffixed hooks.
''' </summary>
Protected MustOverride Function CreateRule_Withstm_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withstm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withitem_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withitem_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Selecttable is followed by two Tabletype hooks, _Table and _View. Tabletype_Table is a different
''' member from Reservedtypes_Table and Strategycolumns_Table_Lparen_Rparen.
''' </summary>
Protected MustOverride Function CreateRule_Selecttable(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tabletype_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tabletype_View(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tablenamefields, Databasename_Identifier and Tablename_Identifier are separate hooks.
''' Databasename_Identifier is also distinct from Dbname_Identifier near the end of the class.
''' </summary>
Protected MustOverride Function CreateRule_Tablenamefields_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablenamefields(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Databasename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Materialize and Materializeinto each have a suffixed and a plain form. Materializeinto_Into is
''' unrelated to Into_Into further down.
''' </summary>
Protected MustOverride Function CreateRule_Materialize_Materialize(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Materialize(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Materializeinto_Into(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Materializeinto(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tablealias, Tablealias2, Tablealiasname_Identifier and the Optionaltablealiasname pair are five
''' independent hooks.
''' </summary>
Protected MustOverride Function CreateRule_Tablealias(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealias2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealiasname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaltablealiasname(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaltablealiasname2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tablenamelist and Fromtablelist each have a _Comma and a plain form, and Tablenameasalias
''' follows. Tablenameasalias is a different member from Tableasalias and Tableasalias_As later on.
''' </summary>
Protected MustOverride Function CreateRule_Tablenamelist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablenamelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fromtablelist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fromtablelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablenameasalias(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Emptyableexpressionlist and Emptyableexpressionlist2 are distinct from Emptyablelist and
''' Emptyableexpressionorpredicatelist. Nothing in the signature guarantees any tokens to the empty
''' form.
''' </summary>
Protected MustOverride Function CreateRule_Emptyableexpressionlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Emptyableexpressionlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionlistoptional_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionlistoptional(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Fromtable comes before the five Resultset hooks: Resultset, _Lparen_Rparen, Resultset2,
''' _Openrowset_Lparen_Rparen and _Union_Lparen_Rparen.
''' </summary>
Protected MustOverride Function CreateRule_Fromtable(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Resultset(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Resultset_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Resultset2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Resultset_Openrowset_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Resultset_Union_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Subquery, Subquery2 and Subquery3 are three hooks. Thatsubquery and Thatsubquery2 later are
''' separate members and do not inherit from these.
''' </summary>
Protected MustOverride Function CreateRule_Subquery(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Subquery2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Subquery3(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tablefilter, Tablecolumns and Optionaladd each have a suffixed and a plain form.
''' Tablefilter_Filter_Lparen_Rparen is distinct from Joinsubtype_Filter and
''' Columnfilterclause_Filter_Lparen_Rparen.
''' </summary>
Protected MustOverride Function CreateRule_Tablefilter_Filter_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablefilter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablecolumns_Columns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablecolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladd_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladd(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Joinlist and Optionaljoinlist each have two members, and the five Join hooks follow. The Join
''' hooks have only suffixed forms and no plain Join.
''' </summary>
Protected MustOverride Function CreateRule_Joinlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Joinlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaljoinlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaljoinlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Join_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Join_Cross_Join(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Join_Cross_Apply(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Join_Outer_Apply(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen has the longest suffix in the Join family, but
''' it is still an ordinary member with the shared signature.
''' </summary>
Protected MustOverride Function CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' On_On, On_Using and the two Usingdefinition hooks are independent. On_On is unrelated to
''' Onoff_On and Databaseparametervalue_On.
''' </summary>
Protected MustOverride Function CreateRule_On_On(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_On_Using(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Usingdefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Usingdefinition_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionaland_And and Optionaland are a pair. The plain form must be overridden even when it
''' contributes nothing.
''' </summary>
Protected MustOverride Function CreateRule_Optionaland_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaland(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Columnandaliaslist pair, Columnandalias and the Optionalcolumnname pair are five members,
''' separate from Columnalias and Columnname earlier in the class.
''' </summary>
Protected MustOverride Function CreateRule_Columnandaliaslist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnandaliaslist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnandalias(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcolumnname(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcolumnname2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Checksnowflake and Checksnowflakelimit each have a suffixed and a plain form. Reading the
''' integer from Checksnowflakelimit_Limit_Integerliteral, and deciding what an unusable value does,
''' is left to its override.
''' </summary>
Protected MustOverride Function CreateRule_Checksnowflake_Check_Snowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Checksnowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Checksnowflakelimit_Limit_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Checksnowflakelimit(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Whenpredicate_When and Whenpredicate are a pair, unrelated to Casewhen_When_Then and the
''' Whenmatched hooks.
''' </summary>
Protected MustOverride Function CreateRule_Whenpredicate_When(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whenpredicate(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The six Jointype hooks have only suffixed forms. Remote, Outer and Joinsubtype that follow each
''' include a plain member as well.
''' </summary>
Protected MustOverride Function CreateRule_Jointype_Inner(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Jointype_Left(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Jointype_Right(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Jointype_Full(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Jointype_Anti(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Jointype_Semi(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Remote_Remote(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Remote(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Outer_Outer(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Outer(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Joinsubtype_Multi(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Joinsubtype_Lookup(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Joinsubtype_Filter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Joinsubtype(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Whereclause and Groupclause lead a run of clause hooks. Groupclause has two suffixed forms and a
''' plain one, and Orderclause, Orderlist, Orderitem and Sorttype follow with their own suffixed and
''' plain forms.
''' </summary>
Protected MustOverride Function CreateRule_Whereclause_Where(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whereclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Groupclause_Group_By(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Groupclause_Group_By_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Groupclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orderclause_Order_By(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orderclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orderlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orderlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Orderitem and Orderitem_All are separate, and Sorttype has _Asc, _Desc and a plain form. An
''' override of the plain Sorttype hook has no direction token to read.
''' </summary>
Protected MustOverride Function CreateRule_Orderitem(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orderitem_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sorttype_Asc(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sorttype_Desc(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Sorttype(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Havingclause and Qualifyclause each pair a suffixed form with a plain one, so both plain forms
''' need overrides.
''' </summary>
Protected MustOverride Function CreateRule_Havingclause_Having(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Havingclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Qualifyclause_Qualify(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Qualifyclause(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Expressionorpredicate has _And, _Or and plain forms. They are separate from Predicateconcat_And
''' and Predicateconcat_Or, which share the suffix words.
''' </summary>
Protected MustOverride Function CreateRule_Expressionorpredicate_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionorpredicate_Or(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionorpredicate(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Predicatelistadvanced is a single hook and the only list-named member in the advanced set.
''' </summary>
Protected MustOverride Function CreateRule_Predicatelistadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Predicateadvanced family has twenty-six members and the Predicate family below has
''' twenty-five. They match suffix for suffix except that Predicateadvanced_Is_In_Lparen_Rparen has
''' no counterpart in Predicate. Behaviour written into one family is not picked up by the other;
''' each must be edited on its own.
''' </summary>
Protected MustOverride Function CreateRule_Predicateadvanced_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Lt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Lteq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Gt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Gteq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Ltgt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Exclameq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Ends_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Starts_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Contains(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The three _Lparen_Rparen forms of Ends_With, Starts_With and Contains are distinct from the bare
''' Ends_With, Starts_With and Contains members above them. A subclass has six overrides to keep
''' consistent here, not three.
''' </summary>
Protected MustOverride Function CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Contains_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Like(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Is_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Is_Undefined(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Is_Select_all(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Predicateadvanced_In_Lparen_Rparen and Predicateadvanced_In_Lparen_Rparen2 differ only by the
''' trailing number, and Predicateadvanced_In stands between them. Their order in the list has no
''' effect.
''' </summary>
Protected MustOverride Function CreateRule_Predicateadvanced_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_In(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_In_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_That_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Exists_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Is_In_Lparen_Rparen exists only in the advanced family.
''' </summary>
Protected MustOverride Function CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced_Is_Distinct_From(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionaladditionallimitadvanced has _Lt, _Lteq, _Eq and a plain form, and Exclusiveoptional
''' follows. Exclusiveoptional has no counterpart outside the advanced set.
''' </summary>
Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Lt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Lteq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Exclusiveoptional_Exclusive(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Exclusiveoptional(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Expressionadvanced, Multexpressionadvanced and Unaryexpadvanced mirror Expression,
''' Multexpression and Unaryexp further down. They are still separate members, so a subclass that
''' wants both sets to behave alike has to implement that in both.
''' </summary>
Protected MustOverride Function CreateRule_Expressionadvanced_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionadvanced_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpressionadvanced_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpressionadvanced_Div(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpressionadvanced_Percent(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpressionadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexpadvanced_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexpadvanced_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexpadvanced_Tilde(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexpadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Predicateconcat has _And, _Or and a plain form, and Not has Not_Not and a plain Not. An override
''' of the plain Not hook is called without the suffix's word to read.
''' </summary>
Protected MustOverride Function CreateRule_Predicateconcat_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateconcat_Or(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicateconcat(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Not_Not(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Not(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Predicate family's twenty-five members run from Predicate_Eq to the unsuffixed Predicate.
''' The Is_In_Lparen_Rparen form of the advanced family has no member here.
''' </summary>
Protected MustOverride Function CreateRule_Predicate_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Lt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Lteq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Gt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Gteq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Ltgt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Exclameq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Ends_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Starts_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Contains(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Ends_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Starts_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Contains_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Predicate_Like and Predicate_Between_And are separate from their advanced counterparts.
''' Predicate_Between_And is also unrelated to Between_Between_And and
''' Selectintegers_Integers_Between_And.
''' </summary>
Protected MustOverride Function CreateRule_Predicate_Like(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Is_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Is_Undefined(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Is_Select_all(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_In(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_In_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_That_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Exists_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate_Is_Distinct_From(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Predicate(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionaladditionallimit mirrors Optionaladditionallimitadvanced with four members. The plain
''' form is abstract like the rest.
''' </summary>
Protected MustOverride Function CreateRule_Optionaladditionallimit_Lt(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladditionallimit_Lteq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladditionallimit_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaladditionallimit(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Thatsubquery and Thatsubquery2 are a numbered pair, separate from the three Subquery hooks
''' above.
''' </summary>
Protected MustOverride Function CreateRule_Thatsubquery(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Thatsubquery2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Expressionlist, Expression, Multexpression and Unaryexp follow the same pattern as the advanced
''' set: operator suffixes plus one plain member each.
''' </summary>
Protected MustOverride Function CreateRule_Expressionlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expression_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expression_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expression(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpression_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpression_Div(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Multexpression_Percent, Multexpressionadvanced_Percent and Percent_Percent share a suffix word
''' but are three separate members.
''' </summary>
Protected MustOverride Function CreateRule_Multexpression_Percent(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Multexpression(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexp_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexp_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexp_Tilde(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unaryexp(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Collation_Collate, the Optionalcollation pair and Collationname_Identifier are four hooks. The
''' numbered plain form Optionalcollation2 is distinct from Optionalcollation.
''' </summary>
Protected MustOverride Function CreateRule_Collation_Collate(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcollation(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcollation2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Collationname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columnfilterclause has three suffixed forms (_Where_Lparen_Rparen, _Case_Lparen_Rparen,
''' _Filter_Lparen_Rparen) and a plain one. Columnfilterclause_Case_Lparen_Rparen is unrelated to
''' Case_Case_End and the other Case hooks.
''' </summary>
Protected MustOverride Function CreateRule_Columnfilterclause_Where_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnfilterclause_Case_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnfilterclause_Filter_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnfilterclause(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Additionaltable_Using_Lparen_Rparen and Additionaltable are a pair, unrelated to On_Using and
''' the Usingdefinition hooks.
''' </summary>
Protected MustOverride Function CreateRule_Additionaltable_Using_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Additionaltable(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Emptyableexpressionorpredicatelist and its numbered form come before Expressionorpredicatelist.
''' There the plain member is declared before the _Comma one, the reverse of most list pairs, which
''' changes nothing since order is irrelevant.
''' </summary>
Protected MustOverride Function CreateRule_Emptyableexpressionorpredicatelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Emptyableexpressionorpredicatelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionorpredicatelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Expressionorpredicatelist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Specialfunction has seven members, from _Cast_Lparen_As_Rparen to the unsuffixed
''' Specialfunction. Four of them are told apart only by how many Comma words appear in the suffix,
''' or by a trailing 2.
''' </summary>
Protected MustOverride Function CreateRule_Specialfunction_Cast_Lparen_As_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunction_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunction_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunction_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunction(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Specialfunctionname has four suffixed members and no plain one. Specialfunctionname_Left and
''' _Right are separate from Jointype_Left and Jointype_Right.
''' </summary>
Protected MustOverride Function CreateRule_Specialfunctionname_Left(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunctionname_Right(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunctionname_Replace(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Specialfunctionname_Concat(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalover, Optionalover2, Over_Over_Lparen_Rparen and Overdefinition are independent. Topover
''' earlier is a different member again.
''' </summary>
Protected MustOverride Function CreateRule_Optionalover(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalover2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Over_Over_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Overdefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dbfunction and Dbfunction2, String_agg_String_agg_Lparen_Rparen and the Withingroup pair are
''' five hooks. Withingroup's long suffix names several words, but the signature is the same as
''' every other hook.
''' </summary>
Protected MustOverride Function CreateRule_Dbfunction(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dbfunction2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_String_agg_String_agg_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withingroup(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Partitionlist and Optionalcolumnnamelist pairs, Partitionword_Partition and the Optionalby
''' pair follow. Partitionword_Partition is a different member from
''' Partition_Partition_Lparen_Rparen later on.
''' </summary>
Protected MustOverride Function CreateRule_Partitionlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Partitionlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcolumnnamelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcolumnnamelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Partitionword_Partition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalby_By(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalby(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Framing has six members: Framing, _Previous_Rows, _All_Rows, _Next_Row, _Previous_Row and
''' Framing2. Framing_All_Rows is distinct from Allrows_All_Rows near the end of the class.
''' </summary>
Protected MustOverride Function CreateRule_Framing(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framing_Previous_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framing_All_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framing_Next_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framing_Previous_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framing2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Frametype_Rows and Frametype_Range have no plain form. Framerange has two forms, and Start and
''' Between_Between_And are single hooks.
''' </summary>
Protected MustOverride Function CreateRule_Frametype_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Frametype_Range(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framerange(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Framerange2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Start(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Between_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The five Bound hooks have only suffixed forms. Two carry an integer token, and turning it into a
''' count is left to their overrides.
''' </summary>
Protected MustOverride Function CreateRule_Bound_Unbounded_Preceding(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bound_Integerliteral_Preceding(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bound_Current_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bound_Integerliteral_Following(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bound_Unbounded_Following(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Case family has four suffixed members, one with _Case_End and three with Iflparen forms that
''' differ in Comma count. Casetype, Casewhenlist, Casewhen and Caseelse follow, each with two
''' members.
''' </summary>
Protected MustOverride Function CreateRule_Case_Case_End(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Case_Iflparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Case_Iflparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Case_Iflparen_Comma_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Casetype(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Casetype2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Casewhenlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Casewhenlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Casewhen_When_Then and Casewhen_Value_When are separate hooks, and Caseelse_Else is unrelated to
''' Else_Else further down.
''' </summary>
Protected MustOverride Function CreateRule_Casewhen_When_Then(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Casewhen_Value_When(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Caseelse_Else(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Caseelse(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tdfunctionname has four suffixed members and no plain form.
''' </summary>
Protected MustOverride Function CreateRule_Tdfunctionname_Td(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tdfunctionname_Ytd(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tdfunctionname_Qtd(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tdfunctionname_Mtd(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Iiffunction has six suffixed members and no plain form. Each is independent, so a subclass that
''' gives them common handling must write that into all six.
''' </summary>
Protected MustOverride Function CreateRule_Iiffunction_Iif(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Iiffunction_Sumif(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Iiffunction_Maxif(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Iiffunction_Minif(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Iiffunction_Countif(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Iiffunction_Avgif(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Style has three members: _Comma_Integerliteral, _Comma and plain. Any numeric value read from
''' the first one is parsed only in its override.
''' </summary>
Protected MustOverride Function CreateRule_Style_Comma_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Style_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Style(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Functionarguments_Lparen_Rparen and the Distinct pair are separate. Distinct_Distinct is
''' distinct from Restriction_Distinct and Predicate_Is_Distinct_From.
''' </summary>
Protected MustOverride Function CreateRule_Functionarguments_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Distinct_Distinct(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Distinct(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Argumentlist has three members, Argumentitem two, and Windowargument one. Argumentitem_Times is
''' unrelated to Columns_Times and the _Times operator hooks.
''' </summary>
Protected MustOverride Function CreateRule_Argumentlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Argumentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Argumentlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Argumentitem_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Argumentitem(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Windowargument(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Foreachclause_For_Each and Foreachclause are a pair; the plain form is abstract too.
''' </summary>
Protected MustOverride Function CreateRule_Foreachclause_For_Each(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Foreachclause(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Soloifstm_If and Ifelsestm_If are separate hooks, followed by the Else pair. Neither If hook
''' calls Else here; any link between them exists only through what the overrides exchange.
''' </summary>
Protected MustOverride Function CreateRule_Soloifstm_If(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ifelsestm_If(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Else_Else(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Else(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Whilestm_While and Breakstm_Break are single hooks with no plain forms.
''' </summary>
Protected MustOverride Function CreateRule_Whilestm_While(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Breakstm_Break(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Deletestm has two suffixed forms, and Truncatestm_Truncate_Table is a single hook. These are
''' separate from Deleteandinsertstm, Truncateandinsertstm and the Truncateordeleteand family.
''' </summary>
Protected MustOverride Function CreateRule_Deletestm_Delete_From(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Deletestm_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Truncatestm_Truncate_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Insertstm has two suffixed forms and Insertvalues a suffixed and a plain one.
''' Insertvalues_Values_Lparen_Rparen is not the same member as the Values part of Whennotmatched's
''' long suffix.
''' </summary>
Protected MustOverride Function CreateRule_Insertstm_Insert_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Insertstm_Insert(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Insertvalues_Values_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Insertvalues(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Bulkinsertstm_Bulk_Insert_From is followed by Withbulkinsertoptions, Bulkparametername,
''' Bulkparameter and Bulkparameterlist, seven hooks in all.
''' </summary>
Protected MustOverride Function CreateRule_Bulkinsertstm_Bulk_Insert_From(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withbulkinsertoptions_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withbulkinsertoptions_Semi(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bulkparametername_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bulkparameter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bulkparameter_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bulkparameterlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Bulkparameterlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Truncateordeleteand has _Truncate_And, _Delete_And and a plain form.
''' </summary>
Protected MustOverride Function CreateRule_Truncateordeleteand_Truncate_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Truncateordeleteand_Delete_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Truncateordeleteand(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Updatestm has four suffixed members and no plain form. Updatestm_Updateall and
''' Updatestm_Updatehistory are separate from Loadtype_Updateall and Loadtype_Updatehistory.
''' </summary>
Protected MustOverride Function CreateRule_Updatestm_Update_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Updatestm_Update(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Updatestm_Updateall(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Updatestm_Updatehistory(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Deleteandinsertstm_Deleteandinsert and Truncateandinsertstm_Truncateandinsert are single hooks.
''' They are not the Loadtype_Deleteandinsert and Loadtype_Truncateandinsert members, which need
''' their own overrides.
''' </summary>
Protected MustOverride Function CreateRule_Deleteandinsertstm_Deleteandinsert(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Truncateandinsertstm_Truncateandinsert(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Mergestm has two suffixed forms, and Etlbasicoptions is a single hook. Etlbasicoptions and
''' Etloptions further down are unrelated members.
''' </summary>
Protected MustOverride Function CreateRule_Mergestm_Merge_Using_On(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergestm_Merge(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Etlbasicoptions(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalidentity, Noaudit, Nobk and Noalter each pair a suffixed form with a plain one. An
''' override can tell whether the word appeared only by which of the two is called.
''' </summary>
Protected MustOverride Function CreateRule_Optionalidentity_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalidentity(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Noaudit_No_audit(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Noaudit(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Nobk_No_bk(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Nobk(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Noalter_No_alter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Noalter(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Mergetype has seven suffixed members and one plain Mergetype, eight in all. Mergetype_Update is
''' distinct from Loadtype_Update and the Updatestm hooks.
''' </summary>
Protected MustOverride Function CreateRule_Mergetype_Upsert(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype_Clone(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype_Soft_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype_History(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype_Incremental(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype_Update(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Mergetype(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tableasalias and Tableasalias_As are a pair, separate from Tablenameasalias and from As_As and
''' As_Is.
''' </summary>
Protected MustOverride Function CreateRule_Tableasalias(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tableasalias_As(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Whenmatched and Whenmatchedand each pair a suffixed form with a plain one. They are independent
''' of the three Whenmatchedclause hooks declared later.
''' </summary>
Protected MustOverride Function CreateRule_Whenmatched_Whenmatched_Then_Update_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whenmatched(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whenmatchedand_And(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whenmatchedand(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The Whennotmatched suffix lists many words, but the hook still takes only Tokens and config. Any
''' structure inside it has to be recovered by the override from those tokens.
''' </summary>
Protected MustOverride Function CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whennotmatched(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Whennotmatchedbysource has a suffixed and a plain form, and Whennotmatchedbysourceaction has two
''' suffixed forms and no plain one.
''' </summary>
Protected MustOverride Function CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whennotmatchedbysource(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whennotmatchedbysourceaction_Update_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whennotmatchedbysourceaction_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' All, Into and Optionalfrom each pair a suffixed form with a plain one, and
''' Partition_Partition_Lparen_Rparen comes with the Optionalpartition pair. All_All is unrelated to
''' Mergetype_All and Differencesoptions_With_All.
''' </summary>
Protected MustOverride Function CreateRule_All_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Into_Into(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Into(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Partition_Partition_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalpartition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalpartition2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalfrom_From(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalfrom(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Declarestrategystm_Declare_Strategy is followed by Strategy and three pairs: Strategyproperties,
''' Strategypropertylist and Strategyproperty.
''' </summary>
Protected MustOverride Function CreateRule_Declarestrategystm_Declare_Strategy(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategy(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategyproperties(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategyproperties2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategypropertylist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategypropertylist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategyproperty(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Strategyproperty2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Strategycolumns_Table_Lparen_Rparen, the two Additem forms and three suffixed Itemtype hooks
''' follow. Additem_Booleanliteral_Add is distinct from Literal_Booleanliteral.
''' </summary>
Protected MustOverride Function CreateRule_Strategycolumns_Table_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Additem_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Additem_Booleanliteral_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Itemtype_Columns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Itemtype_Business_Key(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Itemtype_Create_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Strategyname_Identifier is a single hook, like the other _Identifier name hooks in this class,
''' and each of those is a separate override.
''' </summary>
Protected MustOverride Function CreateRule_Strategyname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Loadstm_Load_With is followed by the Optionalcreatecolumns pair and three Source hooks.
''' Loadstm_Load_With is a different member from Executeprocedurename_Load.
''' </summary>
Protected MustOverride Function CreateRule_Loadstm_Load_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcreatecolumns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalcreatecolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Source(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Source_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Source2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Loadtype has eight suffixed members and, unlike Mergetype, no plain form. Each suffix names a
''' word that also appears in another family, but these are their own members.
''' </summary>
Protected MustOverride Function CreateRule_Loadtype_Update(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Merge(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Insert(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Deleteandinsert(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Truncateandinsert(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Updatehistory(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Updateall(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loadtype_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Etloptions is a single unsuffixed hook.
''' </summary>
Protected MustOverride Function CreateRule_Etloptions(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Whenmatchedclause has two suffixed forms, ending in _Update and _Delete, and a plain form.
''' </summary>
Protected MustOverride Function CreateRule_Whenmatchedclause_Whenmatched_And_Then_Update(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whenmatchedclause_Whenmatched_And_Then_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Whenmatchedclause(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' The four Setting*clause families each pair a suffixed hook with a plain one, except
''' Settingdeleteclause, which has two suffixed forms and a plain one.
''' </summary>
Protected MustOverride Function CreateRule_Settingmodifiedclause_Whenmodified_Then_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settingmodifiedclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settingupdateclause_Whenupdate_Then_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settingupdateclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settinginsertclause_Wheninsert_Then_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settinginsertclause(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settingdeleteclause_Whenmissing_Then_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settingdeleteclause_Whenmissing_Then_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Settingdeleteclause(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dropviewstm_Drop_View and Createviewstm_Create_View are single hooks, followed by View, the two
''' Viewcontent forms and Viewname_Identifier.
''' </summary>
Protected MustOverride Function CreateRule_Dropviewstm_Drop_View(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createviewstm_Create_View(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_View(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Viewcontent(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Viewcontent2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Viewname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dropextendedpropertystm and Createextendedpropertystm have long suffixes but the same two
''' parameters as every hook. Extendedpropertyname_Identifier follows as a single hook.
''' </summary>
Protected MustOverride Function CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createextendedpropertystm_Create_Extended_Property_On_Procedure_With_Value(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Extendedpropertyname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dropprocedurestm_Drop_Procedure and Createprocedurestm_Create_Procedure lead a run of procedure
''' hooks: Proceduretype, Procedure, Optionalprocedurename, three Procedurebody forms,
''' Procedureparams and Procedurename_Identifier.
''' </summary>
Protected MustOverride Function CreateRule_Dropprocedurestm_Drop_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createprocedurestm_Create_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Proceduretype_Main(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Proceduretype(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalprocedurename(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalprocedurename2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Procedurebody, Procedurebody2 and Procedurebody3 are three independent overrides. Functionbody
''' below is unrelated to any of them.
''' </summary>
Protected MustOverride Function CreateRule_Procedurebody(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedurebody2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedurebody3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedureparams_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedureparams(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedurename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Functionname_Identifier and the Withoutlogger pair are separate from Procedurename_Identifier
''' and the Logger hooks.
''' </summary>
Protected MustOverride Function CreateRule_Functionname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withoutlogger_Without_Logger(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withoutlogger(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Parameterlist has three members and Parameter two. Output and As have three each, and
''' Defaultvalue two. As_Is is distinct from the Is-prefixed predicate suffixes.
''' </summary>
Protected MustOverride Function CreateRule_Parameterlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Parameterlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Parameterlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Parameter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Parameter2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Output_Out and Output_Output are separate members, so an override cannot treat them as one
''' through a shared name.
''' </summary>
Protected MustOverride Function CreateRule_Output_Out(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Output_Output(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Output(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_As_As(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_As_Is(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_As(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Defaultvalue_Eq and Defaultvalue are separate from Default_Default, Defaultconstraint_Default
''' and Defaultcolumnconstraint_For later on.
''' </summary>
Protected MustOverride Function CreateRule_Defaultvalue_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Defaultvalue(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dropfunctionstm_Drop_Function, Createfunctionstm_Create_Function and two Function forms
''' differing only in a trailing _Table follow.
''' </summary>
Protected MustOverride Function CreateRule_Dropfunctionstm_Drop_Function(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createfunctionstm_Create_Function(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Function_Lparen_Rparen_Returns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Function_Lparen_Rparen_Returns_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Returnstm_Return and Returnstm_Return2 differ only in their trailing number, and the two
''' Functionbody forms follow the same pattern.
''' </summary>
Protected MustOverride Function CreateRule_Returnstm_Return(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Returnstm_Return2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Functionbody(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Functionbody2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Declarelogger_Declare_Semi, Logger_Logger, the Default pair and Loggername_Identifier form the
''' logger declaration hooks. Declarelogger_Declare_Semi is distinct from Declarestm_Declare.
''' </summary>
Protected MustOverride Function CreateRule_Declarelogger_Declare_Semi(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Logger_Logger(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Default_Default(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Default(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loggername_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalparameterlist has a suffixed and a plain form, separate from Parameterlist and
''' Procedureparams.
''' </summary>
Protected MustOverride Function CreateRule_Optionalparameterlist_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalparameterlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Loggerclauselist has two forms, Loggerclause_Begin_End one, and Clausetype four numbered forms.
''' </summary>
Protected MustOverride Function CreateRule_Loggerclauselist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loggerclauselist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Loggerclause_Begin_End(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clausetype(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clausetype2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clausetype3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clausetype4(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Procedureinit_Procedure, Procedurefinalizization_Procedure, Statementinit_Statement and
''' Statementfinalizization_Statement are four hooks. Overrides must use the spelling
''' Procedurefinalizization and Statementfinalizization exactly as declared.
''' </summary>
Protected MustOverride Function CreateRule_Procedureinit_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Procedurefinalizization_Procedure(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Statementinit_Statement(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Statementfinalizization_Statement(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Initialization_Initialization and Finalization_Finalization are single hooks, unrelated to the
''' four init and finalizization hooks above.
''' </summary>
Protected MustOverride Function CreateRule_Initialization_Initialization(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Finalization_Finalization(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Declarestm_Declare is followed by the Declarelist and Optionaldeclarelist pairs. The Optional
''' prefix does not make those hooks optional to override.
''' </summary>
Protected MustOverride Function CreateRule_Declarestm_Declare(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Declarelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Declarelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaldeclarelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaldeclarelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Variabledeclaration has a plain and an _Eq form, and Variabledeclarationlist has a _Comma and a
''' plain form.
''' </summary>
Protected MustOverride Function CreateRule_Variabledeclaration(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Variabledeclaration_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Variabledeclarationlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Variabledeclarationlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Onoff has _On, _Off and a plain form. These are separate from Databaseparametervalue_On and
''' _Off, which have their own overrides.
''' </summary>
Protected MustOverride Function CreateRule_Onoff_On(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Onoff_Off(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Onoff(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Setstm_Set and Setstm_Set2 differ only by number, and Variablename_Identifier is a single hook.
''' </summary>
Protected MustOverride Function CreateRule_Setstm_Set(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Setstm_Set2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Variablename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Executestm has a plain and an _Eq form, and Executeprocedurename has a plain and a _Load form.
''' </summary>
Protected MustOverride Function CreateRule_Executestm(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Executestm_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Executeprocedurename(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Executeprocedurename_Load(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Executeword_Execute and Executeword_Exec are two members. They are unrelated to
''' Executedynamicstm_Execute_Lparen_Rparen near the end of the class.
''' </summary>
Protected MustOverride Function CreateRule_Executeword_Execute(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Executeword_Exec(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Execparams has three forms and Execparam two, each with its own override.
''' </summary>
Protected MustOverride Function CreateRule_Execparams_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Execparams(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Execparams2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Execparam(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Execparam_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Createtablestm has two suffixed forms. Fact, Optionalrows and Droptablestm_Drop_Table follow,
''' and Itemtype_Create_Table is a separate member.
''' </summary>
Protected MustOverride Function CreateRule_Createtablestm_Create_Table_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createtablestm_Create_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fact_Fact(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fact(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalrows(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalrows2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Droptablestm_Drop_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Oralterorreplace has _Or_Alter, _Or_Replace and a plain form. Orreplace later has the same two
''' suffix words in the other order; those are separate members.
''' </summary>
Protected MustOverride Function CreateRule_Oralterorreplace_Or_Alter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Oralterorreplace_Or_Replace(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Oralterorreplace(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Ifexists and Ifnotexists each pair a suffixed form with a plain one. Ifnotexists_If_Not_Exists
''' is distinct from Ifnotexistsorreplace_If_Not_Exists.
''' </summary>
Protected MustOverride Function CreateRule_Ifexists_If_Exists(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ifexists(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ifnotexists_If_Not_Exists(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ifnotexists(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Createcolumnlist has a _Comma and a plain form, and Createcolumn has two numbered forms.
''' </summary>
Protected MustOverride Function CreateRule_Createcolumnlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createcolumnlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createcolumn(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createcolumn2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tableconstraint has _Constraint, _Index and a plain form, followed by the Optionalconstraintname
''' pair and Constraintname_Identifier.
''' </summary>
Protected MustOverride Function CreateRule_Tableconstraint_Constraint(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tableconstraint_Index(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tableconstraint(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalconstraintname(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalconstraintname2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Constraintname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Tableconstraintdefinition through Tableconstraintdefinition4 are four independent hooks.
''' </summary>
Protected MustOverride Function CreateRule_Tableconstraintdefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tableconstraintdefinition2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tableconstraintdefinition3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tableconstraintdefinition4(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columndefinition, Createcolumndefinition and its _As form, and the Optionaltype pair are five
''' hooks. Createcolumndefinition_As is unrelated to As_As.
''' </summary>
Protected MustOverride Function CreateRule_Columndefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createcolumndefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createcolumndefinition_As(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaltype(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionaltype2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalconstraintlist and Constraintlist each have two forms, and
''' Checkconstraint_Check_Lparen_Rparen is a single hook distinct from Checkornocheck_Check.
''' </summary>
Protected MustOverride Function CreateRule_Optionalconstraintlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalconstraintlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Constraintlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Constraintlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Checkconstraint_Check_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Columnconstraint through Columnconstraint6 are six independent members, separate from the
''' Tableconstraint hooks.
''' </summary>
Protected MustOverride Function CreateRule_Columnconstraint(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnconstraint2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnconstraint3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnconstraint4(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnconstraint5(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Columnconstraint6(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Nullnotnull has two suffixed forms and no plain one. Identityconstraint has three suffixed
''' forms, one carrying _Lparen_Comma_Rparen, and its override alone decides how the two parts are
''' read.
''' </summary>
Protected MustOverride Function CreateRule_Nullnotnull_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Nullnotnull_Not_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Identityconstraint_Identity(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Identityconstraint_Auto_increment(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Integervalue has _Minus_Integerliteral, _Plus_Integerliteral and _Integerliteral forms, and
''' applying the sign is left to the overrides. If an override parses the digits into Integer and
''' then negates, the text 2147483648 overflows even though −2147483648 fits in Integer.
''' </summary>
Protected MustOverride Function CreateRule_Integervalue_Minus_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Integervalue_Plus_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Integervalue_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Defaultconstraint_Default and Uniqueconstraint are single hooks. Uniquetype has three suffixed
''' forms and no plain one, and Clusteredtype has two suffixed forms and a plain one.
''' </summary>
Protected MustOverride Function CreateRule_Defaultconstraint_Default(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Uniqueconstraint(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Uniquetype_Primary_Key(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Uniquetype_Unique(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Uniquetype_Nonunique(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clusteredtype_Clustered(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clusteredtype_Nonclustered(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Clusteredtype(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Constraintcolumns, Foreignconstraint_References, Defaultcolumnconstraint_For,
''' Optionalforeignkey, Referencedcolumns and Constraintcolumnlist follow. Constraintcolumns and
''' Referencedcolumns each pair an _Lparen_Rparen form with a plain one.
''' </summary>
Protected MustOverride Function CreateRule_Constraintcolumns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Constraintcolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Foreignconstraint_References(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Defaultcolumnconstraint_For(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalforeignkey(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Referencedcolumns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Referencedcolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Constraintcolumnlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Constraintcolumnlist(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Constraintcolumn is a single hook, distinct from Constraintcolumnlist and Constraintcolumns.
''' </summary>
Protected MustOverride Function CreateRule_Constraintcolumn(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Altertableallconstraintsstm is a single hook, followed by two Checkornocheck forms and three
''' Withcheckornocheck members.
''' </summary>
Protected MustOverride Function CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Checkornocheck_Check(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Checkornocheck_Nocheck(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withcheckornocheck_With_Check(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withcheckornocheck_With_Nocheck(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Withcheckornocheck(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Ondelete has a suffixed and a plain form, and Ondeleteoption has four suffixed forms and no
''' plain one. Ondeleteoption_Set_Null is distinct from Nullnotnull_Null.
''' </summary>
Protected MustOverride Function CreateRule_Ondelete_On_Delete(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ondelete(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ondeleteoption_Cascade(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ondeleteoption_Set_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ondeleteoption_Set_Default(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ondeleteoption_Noaction(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Altertablestm_Alter_Table leads six Tablealteration forms, all suffixed.
''' Tablealteration_Drop_Index is distinct from Dropindexstm_Drop_Index_On.
''' </summary>
Protected MustOverride Function CreateRule_Altertablestm_Alter_Table(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealteration_Add(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealteration_Alter_Column(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealteration_Drop_Column(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealteration_Drop_Constraint(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealteration_Drop_Index(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Tablealteration_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Ifnotexistsorreplace has two suffixed forms and a plain one, apart from Ifnotexists,
''' Oralterorreplace and Orreplace.
''' </summary>
Protected MustOverride Function CreateRule_Ifnotexistsorreplace_If_Not_Exists(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ifnotexistsorreplace_Or_Replace(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Ifnotexistsorreplace(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Username_Identifier, two Createschemastm forms, Schemaname_Identifier and
''' Dropschemastm_Drop_Schema are five hooks.
''' </summary>
Protected MustOverride Function CreateRule_Username_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createschemastm_Create_Schema(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createschemastm_Create_Schema_Authorization(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Schemaname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dropschemastm_Drop_Schema(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Executedynamicstm_Execute_Lparen_Rparen and Executedynamicsqlstm_Execute_Dynamic are separate
''' hooks with different prefixes.
''' </summary>
Protected MustOverride Function CreateRule_Executedynamicstm_Execute_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Executedynamicsqlstm_Execute_Dynamic(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Printstm_Print is a single hook. Assertstm has an _Assert_Else form and an _Assert form, and the
''' three Assertelse hooks come next.
''' </summary>
Protected MustOverride Function CreateRule_Printstm_Print(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertstm_Assert_Else(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertstm_Assert(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Assertelse, Assertelse2 and Assertelse3 are independent. Assertsnowflake_Snowflake, the two
''' Assertcondition forms, Assertpredicate and Assertexists_That_Exists follow.
''' </summary>
Protected MustOverride Function CreateRule_Assertelse(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertelse2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertelse3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertsnowflake_Snowflake(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertcondition(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertcondition2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertpredicate(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Assertexists_That_Exists(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Allrows_All_Rows and Allrows are a pair distinct from Framing_All_Rows.
''' </summary>
Protected MustOverride Function CreateRule_Allrows_All_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Allrows(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalindexname has two forms and Indexname_Identifier one. Dropindexstm_Drop_Index_On and
''' Createindexstm_Create_Index_On_Lparen_Rparen follow.
''' </summary>
Protected MustOverride Function CreateRule_Optionalindexname(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalindexname2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Indexname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dropindexstm_Drop_Index_On(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Unique_Unique and Unique are a pair, apart from Uniquetype_Unique. Orreplace has _Or_Replace,
''' _Or_Alter and a plain form, separate from Oralterorreplace.
''' </summary>
Protected MustOverride Function CreateRule_Unique_Unique(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Unique(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orreplace_Or_Replace(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orreplace_Or_Alter(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Orreplace(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Includeindexcolumns and Partialindex each pair a suffixed form with a plain one.
''' Partialindex_Where is another member that reuses the word Where.
''' </summary>
Protected MustOverride Function CreateRule_Includeindexcolumns_Include_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Includeindexcolumns(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Partialindex_Where(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Partialindex(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Dbname_Identifier is followed by Createdatabasestm, Dropdatabasestm and Alterdatabasestm, each a
''' single suffixed hook.
''' </summary>
Protected MustOverride Function CreateRule_Dbname_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createdatabasestm_Create_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Dropdatabasestm_Drop_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Alterdatabasestm_Alter_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Databasealteration and its _Set_Semi form, Databaseparameter_Identifier, and three
''' Databaseparametervalue forms follow.
''' </summary>
Protected MustOverride Function CreateRule_Databasealteration(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Databasealteration_Set_Semi(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Databaseparameter_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Databaseparametervalue_On(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Databaseparametervalue_Off(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Databaseparametervalue(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Alterdatabasetermination has a _With and a plain form. Termination has two suffixed forms and no
''' plain one.
''' </summary>
Protected MustOverride Function CreateRule_Alterdatabasetermination_With(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Alterdatabasetermination(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Termination_No_wait(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Termination_Rollback_Immediate(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Usedatabasestm_Use, Createlinkedserverstm and Updatestatisticsstm_Updatestatistics are three
''' single hooks.
''' </summary>
Protected MustOverride Function CreateRule_Usedatabasestm_Use(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Updatestatisticsstm_Updatestatistics(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Indexlist, Optionalindexlist and Fullscanoption each pair a suffixed form with a plain one.
''' </summary>
Protected MustOverride Function CreateRule_Indexlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Indexlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalindexlist_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalindexlist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fullscanoption_Withfullscan(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Fullscanoption(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Line through Line4 are four numbered hooks, separate from the Lineliteral and Objectline hooks
''' below.
''' </summary>
Protected MustOverride Function CreateRule_Line(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Line2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Line3(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Line4(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Propertynameequal_Set_property_name_equal is a single hook, distinct from the Propertyname hooks
''' near the top.
''' </summary>
Protected MustOverride Function CreateRule_Propertynameequal_Set_property_name_equal(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Lineliteral, Objectlinelist and Objectline each have a plain and a numbered form, six hooks.
''' </summary>
Protected MustOverride Function CreateRule_Lineliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Lineliteral2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectlinelist(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectlinelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectline(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Objectline2(Tokens As IEnumerable(Of Token), config As Config) As Object
''' <summary>
''' Optionalstring and Optionalstring2 close the region. Like every hook above, both must be
''' overridden before a concrete subclass compiles, and either may return Nothing.
''' </summary>
Protected MustOverride Function CreateRule_Optionalstring(Tokens As IEnumerable(Of Token), config As Config) As Object
Protected MustOverride Function CreateRule_Optionalstring2(Tokens As IEnumerable(Of Token), config As Config) As Object
#End Region
End Class
