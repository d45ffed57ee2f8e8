' Declares an abstract contract of over a thousand Protected MustOverride functions that a
' concrete parser must supply, one per rule name, each taking a forward-only IEnumerable(Of Token)
' plus a Config and returning an untyped Object. The class holds no fields and no method bodies,
' so any state, any call order and all behaviour come from outside this class. Each name is
' CreateRule_ plus a rule head and the underscore-joined words after it. A trailing counter such
' as 2 or 16 separates members that would otherwise share a name. Because every signature here is
' identical, only the name ties an implementation to its rule.
Imports Sydadex.Sql.GoldParser

Partial Friend MustInherit Class TemplateParser
    Inherits Parser

    ''' <summary>
    ''' Inicio, Inicio_Crono_deserialize and Inicio_Crono_deserialize_into are three separate
    ''' obligations. A subclass that leaves out any one of them compiles only if it is itself
    ''' declared MustInherit, which is the only way to pass part of this list on to a further
    ''' subclass.
    ''' </summary>
    Protected MustOverride Function CreateRule_Inicio(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Inicio_Crono_deserialize(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Inicio_Crono_deserialize_into(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Programa and Programa2 differ only by the trailing 2. With identical parameters and return
    ''' type, the compiler cannot notice a body written for one being placed under the other, so
    ''' check each override against its rule name, not its signature.
    ''' </summary>
    Protected MustOverride Function CreateRule_Programa(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Programa2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' CreateRule_Sqlstms here and CreateRule_Sqlstm further down are different members. Visual
    ''' Basic compares names without regard to case, so SQLSTMS would still bind here, but dropping
    ''' the final s binds to the other rule.
    ''' </summary>
    Protected MustOverride Function CreateRule_Sqlstms(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstms2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Object_Lparen_Rparen and the bare Object are two members. The bare head carries no suffix
    ''' words, so a search for a suffix never finds it, and it needs its own override just the same.
    ''' </summary>
    Protected MustOverride Function CreateRule_Object_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Object(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tokens has no ByVal keyword but is passed by value like config, because ByVal is the Visual
    ''' Basic default. Reassigning either parameter inside an override has no effect on the caller's
    ''' variable.
    ''' </summary>
    Protected MustOverride Function CreateRule_Deserializable(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Deserializable2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Stringvalue has three alternatives, ending in Stringliteral, Textliteral and
    ''' Interpolatedtextliteral. Textliteral is also the whole tail of Textliteralvalue_Textliteral
    ''' just below, so the same final word names members under different heads, and the head must be
    ''' read too.
    ''' </summary>
    Protected MustOverride Function CreateRule_Stringvalue_Stringliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Stringvalue_Textliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Stringvalue_Interpolatedtextliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Textliteralvalue_Textliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' The pattern of a _Comma member beside a bare member, as in Stringlist_Comma and Stringlist,
    ''' recurs for many list heads below, such as Literallist, Propertyassigmentlist, Expressionlist
    ''' and Columnlist. Each pair is two overrides, not one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Stringlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Stringlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Literal has eleven members: Integerliteral, Hexliteral, Realliteral, the bare head,
    ''' Dateliteral, Booleanliteral, File_content, Null, Select_all, Undefined and Literal2.
    ''' Cmdliteral near the end of the class shares only five of these suffixes, so the two families
    ''' cannot be covered by one shared list of names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Literal_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Hexliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Realliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Dateliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Booleanliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_File_content(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Select_all(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Undefined(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literal2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Negativeliteral has only the Minus_Integerliteral and Minus_Realliteral forms. There is no
    ''' Negativeliteral counterpart to Literal_Hexliteral or Literal_Dateliteral. Integervalue
    ''' further down has its own separate Minus_Integerliteral member, which a Negativeliteral
    ''' override does not cover.
    ''' </summary>
    Protected MustOverride Function CreateRule_Negativeliteral_Minus_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Negativeliteral_Minus_Realliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' A counter applies to one exact base name, not to the head as a whole. Here
    ''' Expressionliteral, Expressionliteral2 and Expressionliteral3 are the three bare-named
    ''' members, and Expressionliteral_Plus sits between them without taking a number. So
    ''' Expressionliteral3 is the fourth member of this head, not the third.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionliteral2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionliteral_Plus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionliteral3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Expressionliteraldefinition_Expression_Lparen_Rparen and the two Expressiondefinition
    ''' members belong to different heads even though both names begin with Expression. A rename or
    ''' search based on that prefix also catches Expressionlist, Expressionorrows,
    ''' Expressionadvanced and others.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionliteraldefinition_Expression_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressiondefinition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressiondefinition2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' The two Expressionlistvalue members share a head but no suffix word: one ends in
    ''' Expression_list_Lparen_Rparen, the other in Lbrace_Rbrace. Neither carries a counter,
    ''' because their full names already differ.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionlistvalue_Expression_list_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlistvalue_Lbrace_Rbrace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' This head shows how counters work. Value_Lparen_Rparen and Value_Lparen_Rparen2 count one
    ''' base name, and Value through Value4 count another. So there is a Value_Lparen_Rparen2 but no
    ''' Value_Lparen_Rparen3, and Value4 is the fourth bare Value, giving six Value members in all.
    ''' </summary>
    Protected MustOverride Function CreateRule_Value_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Value_Lparen_Rparen2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Value(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Value2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Value3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Value4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Specialvalue has four bare-named members and no suffixed ones. Since only the counter
    ''' distinguishes them, an added fifth alternative would have to be named Specialvalue5, and
    ''' every concrete subclass would then fail to compile until it overrides that new member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Specialvalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialvalue2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialvalue3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialvalue4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Genericliteral has nine members: the bare head, Object_type, Directory,
    ''' Parameter_list_Lparen_Rparen, Where_Lparen_Rparen, and Genericliteral2 through
    ''' Genericliteral5. Removing any of them makes every subclass override of that name an error,
    ''' since Overrides then has no base member to override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Genericliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral_Object_type(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral_Directory(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral_Parameter_list_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral_Where_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Listvalue_Lparen_Rparen stands alone, while Emptyablelist and Emptyablelist2 follow the
    ''' bare-plus-counter form. No body exists here to call through MyBase, so each override must
    ''' build its result entirely itself.
    ''' </summary>
    Protected MustOverride Function CreateRule_Listvalue_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyablelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyablelist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Objecttype has an Identifier member and a bare one. Reservedtypes has three suffixed
    ''' members, Snowflake, Database and Table, and no bare member, so there is no
    ''' CreateRule_Reservedtypes to override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Objecttype_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Objecttype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedtypes_Snowflake(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedtypes_Database(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedtypes_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' List, List2 and List3 are distinct from Listvalue, Literallist, Stringlist and the other
    ''' heads that end in list. A name-based search for List should match on the whole word after
    ''' CreateRule_ so it does not pick up those.
    ''' </summary>
    Protected MustOverride Function CreateRule_List(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_List2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_List3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Literallist_Comma and Literallist are another _Comma and bare pair. Their tokens arrive as
    ''' an IEnumerable(Of Token), so an override can rely on nothing beyond forward enumeration
    ''' unless it materialises the sequence first, for example with ToList.
    ''' </summary>
    Protected MustOverride Function CreateRule_Literallist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Literallist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Propertyname has an Identifier form and a bare form. Reservedword_To is a separate head with
    ''' a single member, placed among the property rules, and is not numbered with them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Propertyname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyname(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedword_To(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Override names must match these declarations letter for letter. Propertyassigment_Eq,
    ''' Assigment, Propertyassigmentlist and Optionalassigmentlist are written without an n after
    ''' the g, and only the letter case may differ in an override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Propertyassigment_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyvalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyvalue2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyvalue3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Assigment and Assigment2 follow the counter form. Their Object return type means a caller
    ''' that expects a particular type has to cast the result, and a mismatch shows up only when
    ''' that cast runs, not at compile time.
    ''' </summary>
    Protected MustOverride Function CreateRule_Assigment(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Assigment2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Propertyassigmentlist_Comma and Propertyassigmentlist are a list pair. Optionalassigmentlist
    ''' and Optionalassigmentlist2, just below, are a separate head with two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Propertyassigmentlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyassigmentlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalassigmentlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalassigmentlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dictionary_Dictionary_Lparen_Rparen repeats its head word as its first suffix word. The same
    ''' doubling appears in All_All, Into_Into, Unique_Unique and several others, so the second word
    ''' cannot be dropped when matching names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dictionary_Dictionary_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Variableassignmentlist and Variableassignment are spelled with assignment, while
    ''' Propertyassigment, Columnassigment and Dataassigment are spelled assigment. An override has
    ''' to copy whichever spelling its own base member uses.
    ''' </summary>
    Protected MustOverride Function CreateRule_Variableassignmentlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variableassignmentlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variableassignment_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Expressionorrows and Expressionorrows2 are the only two members of this head. Like every
    ''' member here, each is Protected, and an override must keep that same access level.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionorrows(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorrows2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Filelocation_Uri and Filelocation_File end in different words. Filelocationorstring and
    ''' Filelocationorstring2 form a separate head whose name begins with Filelocation, so that
    ''' prefix alone does not identify one head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Filelocation_Uri(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocation_File(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocationorstring(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocationorstring2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Typename has two members, ending in Identifier and Csv. The five Type members below are a
    ''' different head, even though Typename begins with Type.
    ''' </summary>
    Protected MustOverride Function CreateRule_Typename_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Typename_Csv(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Type(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Type has five members: the bare head, Lparen_Integerliteral_Rparen,
    ''' Lparen_Integerliteral_Comma_Integerliteral_Rparen, Lparenmaxrparen and Type2.
    ''' Lparenmaxrparen is written as one word with no underscores, so splitting names at
    ''' underscores leaves it whole.
    ''' </summary>
    Protected MustOverride Function CreateRule_Type_Lparen_Integerliteral_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Type_Lparenmaxrparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Type2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Taggedsqlstm has one member and is distinct from the Sqlstm head on the next line.
    ''' Tag_Ltlt_Gtgt and Tag come much further down as their own head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Taggedsqlstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Sqlstm has ten members: Sqlstm through Sqlstm8, Sqlstm_Numnumnum and Sqlstm_Semi. The eight
    ''' numbered ones differ only by counter, so an implementation moved to the wrong number still
    ''' compiles and goes unnoticed.
    ''' </summary>
    Protected MustOverride Function CreateRule_Sqlstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm7(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm8(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm_Numnumnum(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm_Semi(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Actionstm has five bare-named members, Actionstm through Actionstm5. Query has three, and
    ''' Selectdynamic_Selectdynamic stands alone after them with its head word doubled.
    ''' </summary>
    Protected MustOverride Function CreateRule_Actionstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Query(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Query2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Query3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectdynamic_Selectdynamic(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dml has sixteen bare-named members, Dml through Dml16, matched by sixteen under Ddl further
    ''' down. The two heads do not share names, so overriding Dml7 says nothing about Ddl7.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dml(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml7(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml8(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml9(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml10(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml11(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml12(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml13(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml14(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml15(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dml16(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Etlstm has seven bare-named members. Because the class is MustInherit, it cannot be
    ''' instantiated itself. Something is created only through a concrete subclass that overrides
    ''' these seven along with every other member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Etlstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlstm2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlstm3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlstm4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlstm5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlstm6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlstm7(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Mergetype has nine members: Upsert, Clone, Soft_Delete, History, Upsert_All, Update, Scd1,
    ''' Scd2 and the bare head. Counters elsewhere start at 2 on a repeated name, and there is no
    ''' bare Mergetype_Scd, so the digits in Scd1 and Scd2 belong to the suffix words.
    ''' </summary>
    Protected MustOverride Function CreateRule_Mergetype_Upsert(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Clone(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Soft_Delete(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_History(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Upsert_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Update(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Scd1(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Scd2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Development has eleven bare-named members, Development through Development11. A subclass
    ''' that declares one of these names without Overrides does not fulfil the obligation: it hides
    ''' the base member, which then stays unimplemented.
    ''' </summary>
    Protected MustOverride Function CreateRule_Development(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development7(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development8(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development9(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development10(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Development11(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Declarationstm has three bare-named members. Declarestm_Declare, further down, is a separate
    ''' head whose name begins the same way.
    ''' </summary>
    Protected MustOverride Function CreateRule_Declarationstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Declarationstm2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Declarationstm3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Ddl has sixteen bare-named members, mirroring Dml in count only. If either head gains a
    ''' member, the new name must be added to every concrete subclass on its own.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ddl(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl7(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl8(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl9(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl10(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl11(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl12(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl13(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl14(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl15(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl16(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Createstm has eleven bare-named members. The heads Createtablestm, Createviewstm,
    ''' Createprocedurestm, Createfunctionstm and the other Create-prefixed heads below are separate
    ''' from these eleven.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm7(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm8(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm9(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm10(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm11(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dmlorddl has three bare-named members and is a head of its own, not a member of Dml or Ddl.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dmlorddl(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dmlorddl2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dmlorddl3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Freesqlstm_Sql has a single member, so it is the one override for its head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Freesqlstm_Sql(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Beginstm_Begin_End and Begintrystm_Begin_Try_End are separate heads. Optionalcatch, Try and
    ''' Catch follow, each as a pair of a suffixed member and a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Beginstm_Begin_End(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Begintrystm_Begin_Try_End(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcatch_Begincatch_End(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcatch(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Try_Try(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Try(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Catch_Catch(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Catch(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Starttransactionstm has two members, ending in Start_Transaction and Begin_Transaction.
    ''' Commitstm, Rollbackstm and Transaction follow, and Transaction pairs Transaction_Transaction
    ''' with a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Starttransactionstm_Start_Transaction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Starttransactionstm_Begin_Transaction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Commitstm_Commit(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Rollbackstm_Rollback(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Transaction_Transaction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Transaction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Throwstm has members ending in Throw and in Raise. Raisestm_Raiserror_Lparen_Rparen is a
    ''' separate head, and Throwargument has two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Throwstm_Throw(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Throwstm_Raise(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Raisestm_Raiserror_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Throwargument(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Throwargument2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Union_Union is a prefix of Union_Union_All, so a plain text search for the shorter name also
    ''' hits the longer one. Unionstm and Unionstm2 are a further head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Unionstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unionstm2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Union_Union_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Union_Union(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Evaluate_Evaluate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Selectstm has eight members. Selectstm_Select2 counts the base name Selectstm_Select, not
    ''' Selectstm, while Selectstm_Select3 and Selectstm_Select4 continue that same count.
    ''' Select_Semi, Select_Where and Select_Filter carry no counter.
    ''' </summary>
    Protected MustOverride Function CreateRule_Selectstm_Select(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select_Semi(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select_Where(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select_Filter(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Fromclause has four members, ending in From_Database, From, From2 and From_Question, where
    ''' From2 counts the From suffix. Optionaldatabasename has three bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Fromclause_From_Database(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fromclause_From(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fromclause_From2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fromclause_From_Question(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldatabasename(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldatabasename2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldatabasename3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Customselect has three bare-named members and Columns has two. Columns is a different head
    ''' from Columnlist, Columnname and Column.
    ''' </summary>
    Protected MustOverride Function CreateRule_Customselect(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Customselect2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Customselect3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columns2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tag_Ltlt_Gtgt and Tag form a suffixed-and-bare pair. Taggedsqlstm, much earlier, is an
    ''' unrelated head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tag_Ltlt_Gtgt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tag(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Columnnamelist, Columnname_Identifier, Columnlist, Columnalias and Key follow one another
    ''' here as separate heads. Columnalias has two bare-named members, and Key pairs Key_Key with a
    ''' bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columnnamelist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnnamelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnalias(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnalias2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Key_Key(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Key(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Column has five members: the bare head, Calculate, Computed, Eq and Eq2, where Eq2 counts
    ''' the Eq suffix. Calculate also ends names under Bundletype, Calculatecombine and Join, so the
    ''' head must be read too.
    ''' </summary>
    Protected MustOverride Function CreateRule_Column(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Calculate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Computed(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Eq2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Simplecolumn, Simplecolumnproperties and Simplecolumnlist are each their own head.
    ''' Columnproperties, after them, is separate again.
    ''' </summary>
    Protected MustOverride Function CreateRule_Simplecolumn(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Simplecolumnproperties(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Simplecolumnlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Simplecolumnlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnproperties(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Bundle pairs Bundle_Bundle with a bare member. Bundletype has five members: None, Remove,
    ''' Function_Identifier, Calculate and the bare head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Bundle_Bundle(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bundle(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_None(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_Remove(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_Function_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_Calculate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Nomerge has three members, ending in No_merge, Nominusmerge and nothing. The first two are
    ''' different names and need two overrides.
    ''' </summary>
    Protected MustOverride Function CreateRule_Nomerge_No_merge(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Nomerge_Nominusmerge(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Nomerge(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Nogroup and Defaultcombinevalue each follow the suffixed-and-bare pair form.
    ''' Defaultcombinevalue_Defaultminusvalue writes its suffix as a single word.
    ''' </summary>
    Protected MustOverride Function CreateRule_Nogroup_No_group(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Nogroup(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultcombinevalue_Defaultminusvalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultcombinevalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Columnassigmentlist_Comma, Columnassigmentlist and Columnassigment_Eq use the assigment
    ''' spelling, which an override must reproduce.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columnassigmentlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnassigmentlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnassigment_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Restriction has All, Distinct and a bare member. Distinct_Distinct and Distinct, further
    ''' down, make up a separate head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Restriction_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Restriction_Distinct(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Restriction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Top has two bare-named members. Topargument has five, and Topover comes later as a head of
    ''' its own.
    ''' </summary>
    Protected MustOverride Function CreateRule_Top(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Top2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Rown_Row_Integerliteral, Skipn_Skip_Integerliteral and Topn_Top_Integerliteral are
    ''' single-member heads. Each has exactly one override and no bare alternative.
    ''' </summary>
    Protected MustOverride Function CreateRule_Rown_Row_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Skipn_Skip_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topn_Top_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Duplicates has only its Duplicates member, while Only and Percent pair a suffixed member
    ''' with a bare one. Topover closes this run.
    ''' </summary>
    Protected MustOverride Function CreateRule_Duplicates_Duplicates(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Only_Only(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Only(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Percent_Percent(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Percent(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Topover(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Comparestm_Compare and Combinestm_Combine are single-member heads. Combineby has three
    ''' members: the bare head, By and Combineby2, where the counter applies to the bare name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Comparestm_Compare(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combinestm_Combine(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineby(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineby_By(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineby2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Combineoptionjointype has four members: Left_Join, Full_Join, Inner_Join and Union_All. The
    ''' Join head further down has twelve members and includes Right_Join, which has no counterpart
    ''' here.
    ''' </summary>
    Protected MustOverride Function CreateRule_Calculatecombine_Calculate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Calculatecombine(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptions_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptions(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Left_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Full_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Inner_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Union_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Rows has four members, ending in Rows_Lparen_Rparen, Column, Row and
    ''' Lparen_Values_Rparen_Lparen_Rparen. Row_Lparen_Rparen, Rowlist and Celllist are separate
    ''' heads.
    ''' </summary>
    Protected MustOverride Function CreateRule_Rows_Rows_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Rows_Column(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Rows_Row(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Rows_Lparen_Values_Rparen_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Celllist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Celllist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Row_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Rowlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Rowlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionalcomma and Cell follow. Cell has three members: the bare head, Eq and Cell2, where
    ''' the counter applies to the bare name, not to Cell_Eq.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalcomma_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcomma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cell(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cell_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cell2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Selectintegers, Selectfile, Withcolumnnames and Separator are short heads. Separator also
    ''' appears as the final word of Optionname_Separator near the end of the class.
    ''' </summary>
    Protected MustOverride Function CreateRule_Selectintegers_Integers_Between_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Selectfile_File(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withcolumnnames_With_Column_Names(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withcolumnnames(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Separator_Separator(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Separator(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Withstm pairs With with a bare member. Withlist has two bare-named members, and Withitem has
    ''' Lparen_Rparen and its counter form Lparen_Rparen2.
    ''' </summary>
    Protected MustOverride Function CreateRule_Withstm_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withstm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withitem_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withitem_Lparen_Rparen2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Databasename_Identifier and Tablename_Identifier each have one member. Many heads have an
    ''' _Identifier member, so the word Identifier alone does not locate a rule.
    ''' </summary>
    Protected MustOverride Function CreateRule_Databasename_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablename_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Materialize and Materializeinto each pair a suffixed member with a bare one. Into_Into and
    ''' Into, much further down, are a different head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Materialize_Materialize(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Materialize(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Materializeinto_Into(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Materializeinto(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tablealias, Tablealiasname, Optionaltablealiasname, Tablenamelist, Fromtablelist and
    ''' Tablenameasalias are separate heads. Tableasalias, much later, differs from Tablenameasalias
    ''' by the word name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tablealias(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealias2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealiasname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltablealiasname(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltablealiasname2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablenamelist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablenamelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fromtablelist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fromtablelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablenameasalias(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Emptyableexpressionlist has two bare-named members and Expressionlistoptional has a
    ''' suffixed-and-bare pair. Emptyableexpressionorpredicatelist, further down, is another head
    ''' with a similar name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Emptyableexpressionlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyableexpressionlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlistoptional_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlistoptional(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Resultset has four members: the bare head, Lparen_Rparen, Resultset2 and
    ''' Union_Lparen_Rparen. Subquery has three bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Fromtable(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset_Union_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Subquery(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Subquery2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Subquery3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tablefilter, Tablecolumns and Optionaladd each pair a suffixed member with a bare one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tablefilter_Filter_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablefilter(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablecolumns_Columns_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablecolumns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladd_Add(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladd(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Joinlist has two bare-named members. Join has twelve, from Join_Join through
    ''' Calculate_Lparen_Rparen, each a separate override with no counters among them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Joinlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Joinlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Inner_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Left_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Right_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Full_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Anti_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Semi_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Cross_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Cross_Apply(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Outer_Apply(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen is the longest Join suffix. Its words must
    ''' be copied exactly, because one missing word gives a new, unrelated member instead of an
    ''' override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Calculate_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionaljoinkeyword, Lateral, Remote and Outer each pair a suffixed member with a bare one.
    ''' Outer is also a word inside Join_Outer_Apply, but that member belongs to the Join head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaljoinkeyword_Join(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaljoinkeyword(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Lateral_Lateral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Lateral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Remote_Remote(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Remote(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Outer_Outer(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Outer(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Crossfromtable has a bare member and a Where_Lparen_Rparen member. Whereclause, further
    ''' down, is a separate head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Crossfromtable(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Crossfromtable_Where_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' On has On_On and On_Using. Optionalon, Usingdefinition and Usingoption follow, and
    ''' Option_Between and Option close the run.
    ''' </summary>
    Protected MustOverride Function CreateRule_On_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_On_Using(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalon(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalon2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Usingdefinition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Usingdefinition_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Usingoption_Option_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Usingoption(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Option_Between(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Option(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Columnandaliaslist is a _Comma and bare pair, followed by the single Columnandalias and by
    ''' Optionalcolumnname, which has two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columnandaliaslist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnandaliaslist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnandalias(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnname(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnname2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Checksnowflake and Checksnowflakelimit each pair a suffixed member with a bare one.
    ''' Whenpredicate does the same right after them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Checksnowflake_Check_Snowflake(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Checksnowflake(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Checksnowflakelimit_Limit_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Checksnowflakelimit(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whenpredicate_When(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whenpredicate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Whereclause, Havingclause and Qualifyclause are suffixed-and-bare pairs. Groupclause has
    ''' three members, because Group_By and Group_By_All are separate names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Whereclause_Where(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whereclause(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Groupclause_Group_By(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Groupclause_Group_By_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Groupclause(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Orderby has a single Order_By member, while Optionalorderby has two bare-named ones.
    ''' Orderlist, Orderitem and Sorttype follow, and Sorttype has Asc, Desc and a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Orderby_Order_By(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalorderby(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalorderby2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Orderlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Orderlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Orderitem(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Orderitem_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sorttype_Asc(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sorttype_Desc(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Sorttype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Havingclause_Having(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Havingclause(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Qualifyclause_Qualify(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Qualifyclause(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Expressionorpredicate has And, Or and a bare member. Predicateconcat, further down, has the
    ''' same three suffix shapes but is a different head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionorpredicate_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicate_Or(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicatelistadvanced(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Predicateadvanced has twenty-six members. Predicate, further down, has twenty-five with the
    ''' same suffixes except Is_In_Lparen_Rparen, which only Predicateadvanced has. A change to one
    ''' family therefore has to be made separately in the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateadvanced_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Lt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Lteq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Gt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Gteq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Ltgt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Exclameq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Ends_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Starts_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Contains(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Contains_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Like(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Between_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Undefined(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Select_all(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_In(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_In_Lparen_Rparen2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' That_Lparen_Rparen, Exists_Lparen_Rparen and Is_Distinct_From also appear under Predicate.
    ''' Is_In_Lparen_Rparen is different from In_Lparen_Rparen and from its counter form
    ''' In_Lparen_Rparen2, and all three are separate members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateadvanced_That_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Exists_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Distinct_From(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionaladditionallimitadvanced has Lt, Lteq, Eq and a bare member, matching
    ''' Optionaladditionallimit further down suffix for suffix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Lt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Lteq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Exclusiveoptional has two bare-named members, and Exclusive has only Exclusive and Excl,
    ''' with no bare member. Inclusive has Inclusive, Incl and a bare member, so the two heads do
    ''' not line up.
    ''' </summary>
    Protected MustOverride Function CreateRule_Exclusiveoptional(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Exclusiveoptional2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Exclusive_Exclusive(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Exclusive_Excl(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Inclusive_Inclusive(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Inclusive_Incl(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Inclusive(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Expressionadvanced has four members: Plus, Minus, the bare head and Times. Expression,
    ''' further down, has only Plus, Minus and the bare head, with no Times member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionadvanced_Plus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionadvanced_Minus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionadvanced(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionadvanced_Times(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Multexpressionadvanced has Times, Div, Percent and a bare member, matching Multexpression.
    ''' Percent also names a member of the separate Percent head earlier.
    ''' </summary>
    Protected MustOverride Function CreateRule_Multexpressionadvanced_Times(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpressionadvanced_Div(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpressionadvanced_Percent(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpressionadvanced(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Unaryexpadvanced has Minus, Plus, Tilde and a bare member, mirroring Unaryexp further down.
    ''' Each is still a distinct override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Unaryexpadvanced_Minus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced_Plus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced_Tilde(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Predicateconcat has And, Or and a bare member. Not, right after it, pairs Not_Not with a
    ''' bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateconcat_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateconcat_Or(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateconcat(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Not_Not(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Not(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Predicate begins here and runs to the bare Predicate member, twenty-five members in all. It
    ''' has no Is_In_Lparen_Rparen member, unlike Predicateadvanced.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicate_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Lt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Lteq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Gt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Gteq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Ltgt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Exclameq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Ends_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Starts_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Contains(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Ends_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Starts_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Contains_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Like(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Between_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Undefined(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Select_all(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_In(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_In_Lparen_Rparen2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_That_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Exists_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Distinct_From(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionaladditionallimit has Lt, Lteq, Eq and a bare member, parallel to the advanced head.
    ''' An override written for one does not satisfy the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaladditionallimit_Lt(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimit_Lteq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimit_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimit(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Thatsubquery has two bare-named members. That_That and That, much further down, are a
    ''' separate head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Thatsubquery(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Thatsubquery2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Expressionlist_Comma and Expressionlist are a list pair. Expressionorpredicatelist, further
    ''' down, declares its bare member before its _Comma member, but the order of declaration has no
    ''' effect on overriding.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Expression has Plus, Minus and a bare member. Multexpression follows with Times, Div,
    ''' Percent and a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expression_Plus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expression_Minus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expression(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression_Times(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression_Div(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression_Percent(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Unaryexp has Minus, Plus, Tilde and a bare member, the same four suffix shapes as
    ''' Unaryexpadvanced.
    ''' </summary>
    Protected MustOverride Function CreateRule_Unaryexp_Minus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp_Plus(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp_Tilde(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Collation_Collate is a single member. Optionalcollation has two bare-named members, and
    ''' Collationname has Identifier and Default.
    ''' </summary>
    Protected MustOverride Function CreateRule_Collation_Collate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcollation(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcollation2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Collationname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Collationname_Default(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Columnfilterclause has four members, ending in Where_Lparen_Rparen, Case_Lparen_Rparen,
    ''' Filter_Lparen_Rparen and nothing. Additionaltable is a suffixed-and-bare pair.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columnfilterclause_Where_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnfilterclause_Case_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnfilterclause_Filter_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnfilterclause(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Additionaltable_Using_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Additionaltable(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Emptyableexpressionorpredicatelist has two bare-named members, followed by
    ''' Expressionorpredicatelist with its bare member first and its _Comma member second.
    ''' </summary>
    Protected MustOverride Function CreateRule_Emptyableexpressionorpredicatelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyableexpressionorpredicatelist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicatelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicatelist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Specialfunction has seven members: Cast_Lparen_As_Rparen, Convert_Lparen_Comma_Rparen,
    ''' Lparen_Rparen, Lparen_Comma_Rparen, Lparen_Comma_Comma_Rparen, Lparen_Rparen2 and the bare
    ''' head. Specialfunctionname has Left, Right and Replace.
    ''' </summary>
    Protected MustOverride Function CreateRule_Specialfunction_Cast_Lparen_As_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Rparen2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Left(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Right(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Replace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionalover has two bare-named members, and Over_Over_Lparen_Rparen, Overdefinition and
    ''' Dbfunction follow. Dbfunction has two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalover(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalover2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Over_Over_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Overdefinition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dbfunction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dbfunction2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' String_agg_String_agg_Lparen_Rparen has an underscore inside its head word, so the head is
    ''' String_agg and not String. Withingroup pairs a long suffixed member with a bare one.
    ''' </summary>
    Protected MustOverride Function CreateRule_String_agg_String_agg_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withingroup(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Partitionlist has three bare-named members. Partitionword_Partition is a single member, and
    ''' Partition_Partition_Lparen_Rparen further down is a separate head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Partitionlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Partitionlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Partitionlist3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Partitionword_Partition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionalby pairs By with a bare member. By also ends Combineby_By, which belongs to another
    ''' head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalby_By(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalby(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Framing has six members: the bare head, Previous_Rows, All_Rows, Next_Row, Previous_Row and
    ''' Framing2. Previous_Rows and Previous_Row differ by one letter and need two overrides.
    ''' </summary>
    Protected MustOverride Function CreateRule_Framing(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_Previous_Rows(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_All_Rows(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_Next_Row(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_Previous_Row(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framing2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Frametype has Rows and Range. Framerange has two bare-named members, and Start and
    ''' Between_Between_And follow as single members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Frametype_Rows(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Frametype_Range(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framerange(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Framerange2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Start(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Between_Between_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Bound has five members: Unbounded_Preceding, Integerliteral_Preceding, Current_Row,
    ''' Integerliteral_Following and Unbounded_Following. None is bare, so there is no
    ''' CreateRule_Bound to override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Bound_Unbounded_Preceding(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Integerliteral_Preceding(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Current_Row(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Integerliteral_Following(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Unbounded_Following(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Case has four members: Case_End, Iflparen_Rparen, Iflparen_Comma_Rparen and
    ''' Iflparen_Comma_Comma_Rparen. Casetype and Casewhenlist each have two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Case_Case_End(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Case_Iflparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Case_Iflparen_Comma_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Case_Iflparen_Comma_Comma_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Casetype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Casetype2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhenlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhenlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Casewhen has When_Then and Value_When, and Caseelse pairs Else with a bare member. Else_Else
    ''' and Else, further down, form a separate head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Casewhen_When_Then(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhen_Value_When(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Caseelse_Else(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Caseelse(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tdfunctionname has four members ending in Td, Ytd, Qtd and Mtd. None is bare, and each is
    ''' its own override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tdfunctionname_Td(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tdfunctionname_Ytd(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tdfunctionname_Qtd(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tdfunctionname_Mtd(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Iiffunction has six members: Iif, Sumif, Maxif, Minif, Countif and Avgif. None is bare, so a
    ''' subclass needs exactly these six names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Iiffunction_Iif(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Sumif(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Maxif(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Minif(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Countif(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Avgif(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Style has Comma_Integerliteral, Comma and a bare member. Comma_Integerliteral and Comma are
    ''' separate names even though one begins with the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Style_Comma_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Style_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Style(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Functionargumentsoptional has two bare-named members. Functionarguments_Lparen_Rparen and
    ''' Distinct follow, and Distinct is a separate head from Restriction_Distinct.
    ''' </summary>
    Protected MustOverride Function CreateRule_Functionargumentsoptional(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Functionargumentsoptional2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Functionarguments_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Distinct_Distinct(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Distinct(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Argumentlist has a _Comma member, a bare member and Argumentlist2, three in all.
    ''' Argumentitem has a bare member and an Eq member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Argumentlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentitem(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentitem_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Windowargument is a single member. Foreachclause pairs For_Each with a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Windowargument(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Foreachclause_For_Each(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Foreachclause(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Soloifstm_If and Ifelsestm_If share their final word but belong to different heads. Else,
    ''' Whilestm_While and Breakstm_Break follow.
    ''' </summary>
    Protected MustOverride Function CreateRule_Soloifstm_If(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifelsestm_If(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Else_Else(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Else(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whilestm_While(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Breakstm_Break(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Deletefromstm_Delete_From and Deleteetlstm_Delete are different heads.
    ''' Truncatestm_Truncate_Table follows as a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Deletefromstm_Delete_From(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Deleteetlstm_Delete(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Truncatestm_Truncate_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' The Insert-prefixed heads here are Insertansistm, Insertvalues, Insertrawstm, Insertifnewstm
    ''' and Insertoverwritestm. Insertvalues and Insertoverwritestm each have two members, and the
    ''' second Insertoverwritestm member ends in Deleteandinsert.
    ''' </summary>
    Protected MustOverride Function CreateRule_Insertansistm_Insert(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Insertvalues_Values_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Insertvalues(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Insertrawstm_Insert_Raw(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Insertifnewstm_Insert_If_New(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Insertoverwritestm_Insert_Overwrite(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Insertoverwritestm_Deleteandinsert(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Updatesetstm_Update_Set is a head of its own. Updatestm has three members, ending in Update,
    ''' Updateall and Updatehistory.
    ''' </summary>
    Protected MustOverride Function CreateRule_Updatesetstm_Update_Set(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Update(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Updateall(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Updatehistory(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Mergeansistm_Merge_Using_On and Mergestm_Merge are separate heads. Mergetype, much earlier,
    ''' is a third.
    ''' </summary>
    Protected MustOverride Function CreateRule_Mergeansistm_Merge_Using_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Mergestm_Merge(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Etlbasicoptions and Etlinsertbasicoptions are single members. Optionalkey has two bare-named
    ''' members, Keycolumns has Key_Lparen_Rparen and Key, and Optionalidentity is a
    ''' suffixed-and-bare pair.
    ''' </summary>
    Protected MustOverride Function CreateRule_Etlbasicoptions(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Etlinsertbasicoptions(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalkey(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalkey2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Keycolumns_Key_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Keycolumns_Key(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalidentity_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalidentity(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Noaudit, Nobk and Noalter each pair a suffixed member with a bare one, six overrides in all.
    ''' </summary>
    Protected MustOverride Function CreateRule_Noaudit_No_audit(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Noaudit(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Nobk_No_bk(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Nobk(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Noalter_No_alter(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Noalter(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tableasalias has a bare member and an As member. It differs from Tablenameasalias, earlier,
    ''' by the word name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tableasalias(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tableasalias_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Whenmatched, Whenmatchedand, Whennotmatched and Whennotmatchedbysource are four heads, each
    ''' a suffixed-and-bare pair. Whennotmatchedbysourceaction has Update_Set and Delete.
    ''' </summary>
    Protected MustOverride Function CreateRule_Whenmatched_Whenmatched_Then_Update_Set(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatched(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatchedand_And(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatchedand(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatched(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysource(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysourceaction_Update_Set(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysourceaction_Delete(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' All, Into and Optionalpartition pair a suffixed member with a bare one, and
    ''' Partition_Partition_Lparen_Rparen stands between them. Optionalfrom follows the same pair
    ''' form.
    ''' </summary>
    Protected MustOverride Function CreateRule_All_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Into_Into(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Into(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Partition_Partition_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalpartition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalpartition2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalfrom_From(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalfrom(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Source has three members: the bare head, Lparen_Rparen and Source2, where the counter
    ''' applies to the bare name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Source(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Source_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Source2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Declarevirtualprocedure and Declarevirtualview each have one member. Declarelogger, further
    ''' down, is another Declare-prefixed head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Declarevirtualprocedure_Declare_Virtual_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Declarevirtualview_Declare_Virtual_View(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dropviewstm, Createviewstm and View are single members. Viewcontent has two bare-named
    ''' members, and Viewname_Identifier closes the view heads.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dropviewstm_Drop_View(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createviewstm_Create_View(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_View(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Viewcontent(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Viewcontent2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Viewname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dropextendedpropertystm and Createextendedpropertystm each have one member.
    ''' Extendedpropertyvalue has As, a bare member and Extendedpropertyvalue2, and
    ''' Extendedpropertytarget has Procedure, Table, Column_Lparen_Rparen and Database.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createextendedpropertystm_Create_Extended_Property_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyvalue_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyvalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyvalue2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Column_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Database(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dropprocedurestm and Createprocedurestm each have one member. Procedure is a bare single
    ''' member, and Optionalprocedurename and Procedurebody have two and three bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dropprocedurestm_Drop_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createprocedurestm_Create_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalprocedurename(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalprocedurename2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurebody(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurebody2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurebody3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Procedureparams pairs Lparen_Rparen with a bare member. Procedurename has Identifier and
    ''' Load, and Functionname_Identifier follows.
    ''' </summary>
    Protected MustOverride Function CreateRule_Procedureparams_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedureparams(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurename_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurename_Load(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Functionname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Withoutlogger is a suffixed-and-bare pair. Parameterlist and Typelist each have a _Comma
    ''' member and two bare-named members, three per head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Withoutlogger_Without_Logger(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withoutlogger(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameterlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameterlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameterlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Typelist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Typelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Typelist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionaltypelist and Optionalreturns each pair a suffixed member with a bare one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaltypelist_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltypelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalreturns_Returns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalreturns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Parameter has two bare-named members. Output has Out, Output and a bare member, and Out and
    ''' Output are separate names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Parameter(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameter2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Output_Out(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Output_Output(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Output(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' As has As, Is and a bare member. Defaultvalue pairs Eq with a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_As_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_As_Is(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultvalue_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultvalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dropfunctionstm and Createfunctionstm each have one member. Function has two members, ending
    ''' in Lparen_Rparen_Returns and Lparen_Rparen_Returns_Table, and the shorter name is a prefix
    ''' of the longer one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dropfunctionstm_Drop_Function(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createfunctionstm_Create_Function(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Function_Lparen_Rparen_Returns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Function_Lparen_Rparen_Returns_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Returnstm has Return and its counter form Return2. Functionbody has three bare-named
    ''' members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Returnstm_Return(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Returnstm_Return2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Functionbody(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Functionbody2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Functionbody3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Declarelogger_Declare_Semi and Logger_Logger are single members. Default pairs
    ''' Default_Default with a bare member, and Loggername_Identifier follows.
    ''' </summary>
    Protected MustOverride Function CreateRule_Declarelogger_Declare_Semi(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Logger_Logger(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Default_Default(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Default(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Loggername_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionalparameterlist is a suffixed-and-bare pair. Loggerclauselist has two bare-named
    ''' members, and Loggerclause_Begin_End is a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalparameterlist_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalparameterlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Loggerclauselist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Loggerclauselist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Loggerclause_Begin_End(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Clausetype has four bare-named members. The Procedureinit, Procedurefinalizization,
    ''' Statementinit and Statementfinalizization members must be named in overrides exactly as
    ''' written here.
    ''' </summary>
    Protected MustOverride Function CreateRule_Clausetype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedureinit_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurefinalizization_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Statementinit_Statement(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Statementfinalizization_Statement(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Initialization_Initialization and Finalization_Finalization each double their head word.
    ''' Declarestm_Declare follows as a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Initialization_Initialization(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Finalization_Finalization(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Declarestm_Declare(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Variabledeclaration has a bare member, an Eq member and Eq2, which counts the Eq suffix.
    ''' Variabledeclarationlist is a _Comma and bare pair.
    ''' </summary>
    Protected MustOverride Function CreateRule_Variabledeclaration(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclaration_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclaration_Eq2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclarationlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclarationlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Onoff has On, Off and a bare member. Databaseparametervalue, further down, also has On and
    ''' Off members but belongs to another head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Onoff_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Onoff_Off(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Onoff(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Setstm has Set and its counter form Set2. Variablename_Identifier follows as a single
    ''' member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Setstm_Set(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Setstm_Set2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Variablename_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Executestm has a bare member and an Eq member. Executeword has Execute and Exec, and
    ''' Execparams has a _Comma member and two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Executestm(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Executestm_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Executeword_Execute(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Executeword_Exec(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Execparams_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Execparams(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Execparams2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Execparam has a bare member and an Eq member. It is separate from Workflowexecparams near
    ''' the end of the class.
    ''' </summary>
    Protected MustOverride Function CreateRule_Execparam(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Execparam_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Createtablestm has two members, one ending in Create_Table_Lparen_Rparen and one in
    ''' Create_Table. Droptablestm_Drop_Table follows as a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createtablestm_Create_Table_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createtablestm_Create_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Droptablestm_Drop_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Oralterorreplace has Or_Alter, Or_Replace and a bare member. Ifexists and Ifnotexists are
    ''' suffixed-and-bare pairs, and Ifnotexistsorreplace, further down, is a separate head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Oralterorreplace_Or_Alter(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Oralterorreplace_Or_Replace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Oralterorreplace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifexists_If_Exists(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifexists(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexists_If_Not_Exists(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexists(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Createcolumnlist is a _Comma and bare pair. Createcolumn has two bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createcolumnlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumnlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumn(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumn2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tableconstraint has Constraint, Index and a bare member. Optionalconstraintname has two
    ''' bare-named members, and Constraintname_Identifier follows.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tableconstraint_Constraint(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraint_Index(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraint(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintname(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintname2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Tableconstraintdefinition has four bare-named members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tableconstraintdefinition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Columndefinition is a single member. Createcolumndefinition has a bare member and an As
    ''' member, and Optionaltype, Optionalconstraintlist and Constraintlist each have two bare-named
    ''' members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columndefinition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumndefinition(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumndefinition_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltype2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintlist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Checkconstraint_Check_Lparen_Rparen is a single member. Columnconstraint has six bare-named
    ''' members, Columnconstraint through Columnconstraint6.
    ''' </summary>
    Protected MustOverride Function CreateRule_Checkconstraint_Check_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint4(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint5(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint6(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Nullnotnull has Null and Not_Null. Identityconstraint has Identity,
    ''' Identity_Lparen_Comma_Rparen and Auto_increment.
    ''' </summary>
    Protected MustOverride Function CreateRule_Nullnotnull_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Nullnotnull_Not_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Identityconstraint_Identity(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Identityconstraint_Auto_increment(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Integervalue has three members, ending in Minus_Integerliteral, Plus_Integerliteral and
    ''' Integerliteral. None is bare.
    ''' </summary>
    Protected MustOverride Function CreateRule_Integervalue_Minus_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Integervalue_Plus_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Integervalue_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Defaultconstraint_Default and Uniqueconstraint are single members. Uniquetype has
    ''' Primary_Key, Unique and Nonunique, and Clusteredtype has Clustered, Nonclustered and a bare
    ''' member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Defaultconstraint_Default(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Uniqueconstraint(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Uniquetype_Primary_Key(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Uniquetype_Unique(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Uniquetype_Nonunique(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Clusteredtype_Clustered(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Clusteredtype_Nonclustered(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Clusteredtype(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Constraintcolumns is a suffixed-and-bare pair. Foreignconstraint_References,
    ''' Referencedcolumns and Defaultcolumnconstraint_For follow as single members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Constraintcolumns_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Foreignconstraint_References(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Referencedcolumns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultcolumnconstraint_For(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionalforeignkey and Optionalcolumnnamelist each pair a suffixed member with a bare one.
    ''' Constraintcolumnlist is a _Comma and bare pair, and Constraintcolumn follows.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalforeignkey(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnnamelist_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnnamelist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumnlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumnlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumn(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Altertableallconstraintsstm_Alter_Table_Constraint_All is a single member. Checkornocheck
    ''' has Check and Nocheck, and Withcheckornocheck has With_Check, With_Nocheck and a bare
    ''' member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Checkornocheck_Check(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Checkornocheck_Nocheck(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withcheckornocheck_With_Check(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withcheckornocheck_With_Nocheck(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withcheckornocheck(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Ondelete pairs On_Delete with a bare member. Ondeleteoption has Cascade, Set_Null,
    ''' Set_Default and Noaction, with no bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ondelete_On_Delete(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ondelete(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Cascade(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Set_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Set_Default(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Noaction(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Altertablestm_Alter_Table is a single member. Tablealteration has six members: Add,
    ''' Alter_Column, Drop_Column, Drop_Constraint, Drop_Index and Lparen_Rparen.
    ''' </summary>
    Protected MustOverride Function CreateRule_Altertablestm_Alter_Table(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Add(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Alter_Column(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Drop_Column(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Drop_Constraint(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Drop_Index(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Ifnotexistsorreplace has If_Not_Exists, Or_Replace and a bare member.
    ''' Ifnotexists_If_Not_Exists, earlier, has the same suffix under a different head.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ifnotexistsorreplace_If_Not_Exists(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexistsorreplace_Or_Replace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexistsorreplace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Username_Identifier is a single member. Createschemastm has Create_Schema and
    ''' Create_Schema_Authorization, and Schemaname_Identifier and Dropschemastm_Drop_Schema follow.
    ''' </summary>
    Protected MustOverride Function CreateRule_Username_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createschemastm_Create_Schema(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createschemastm_Create_Schema_Authorization(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Schemaname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dropschemastm_Drop_Schema(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Executedynamicstm_Execute_Lparen_Rparen and Executedynamicsqlstm_Execute_Dynamic are
    ''' separate heads that differ by the word sql.
    ''' </summary>
    Protected MustOverride Function CreateRule_Executedynamicstm_Execute_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Executedynamicsqlstm_Execute_Dynamic(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Printstm_Print and Assertstm_Assert are single members. Assertelse has two bare-named
    ''' members, and Assertexists_Exists follows.
    ''' </summary>
    Protected MustOverride Function CreateRule_Printstm_Print(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Assertstm_Assert(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Assertelse(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Assertelse2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Assertexists_Exists(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' That pairs That_That with a bare member. Ororelse has Or and Else, and
    ''' Assertsnowflakestm_Assert_Snowflake is a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_That_That(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_That(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ororelse_Or(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Ororelse_Else(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Assertsnowflakestm_Assert_Snowflake(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionalindexname has two bare-named members, followed by Indexname_Identifier,
    ''' Dropindexstm_Drop_Index_On and Createindexstm_Create_Index_On_Lparen_Rparen.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalindexname(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalindexname2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Indexname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dropindexstm_Drop_Index_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Unique_Unique and Unique are a head of their own, separate from Uniquetype_Unique.
    ''' Orreplace, Includeindexcolumns and Partialindex are further suffixed-and-bare pairs.
    ''' </summary>
    Protected MustOverride Function CreateRule_Unique_Unique(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Unique(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Orreplace_Or_Replace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Orreplace(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Includeindexcolumns_Include_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Includeindexcolumns(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Partialindex_Where(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Partialindex(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dbname_Identifier is separate from Databasename_Identifier earlier. Createdatabasestm,
    ''' Dropdatabasestm and Alterdatabasestm each have one member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dbname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createdatabasestm_Create_Database(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dropdatabasestm_Drop_Database(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Alterdatabasestm_Alter_Database(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Databasealteration has a bare member and a Set_Semi member. Databaseparameter_Identifier
    ''' follows, and Databaseparametervalue has On, Off and a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Databasealteration(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Databasealteration_Set_Semi(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparameter_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparametervalue_On(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparametervalue_Off(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparametervalue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Alterdatabasetermination pairs With with a bare member. Termination has No_wait and
    ''' Rollback_Immediate, with no bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Alterdatabasetermination_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Alterdatabasetermination(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Termination_No_wait(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Termination_Rollback_Immediate(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Usedatabasestm_Use, Killstm_Kill,
    ''' Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen and
    ''' Updatestatisticsstm_Updatestatistics are single-member heads.
    ''' </summary>
    Protected MustOverride Function CreateRule_Usedatabasestm_Use(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Killstm_Kill(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestatisticsstm_Updatestatistics(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Indexlist is a _Comma and bare pair, and Optionalindexlist and Fullscanoption are
    ''' suffixed-and-bare pairs.
    ''' </summary>
    Protected MustOverride Function CreateRule_Indexlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Indexlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalindexlist_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalindexlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fullscanoption_Withfullscan(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Fullscanoption(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Login_Identifier and Role_Identifier are single members. Createloginstm_Create_Login_With
    ''' and Createuserstm_Create_User follow.
    ''' </summary>
    Protected MustOverride Function CreateRule_Login_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Role_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createloginstm_Create_Login_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Createuserstm_Create_User(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Userlogin has Without_Login, For_Login and With. Asuserrole pairs As with a bare member, and
    ''' Alteruserstm, Dropuserstm, Droploginstm and Alterrolestm each have one member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Userlogin_Without_Login(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Userlogin_For_Login(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Userlogin_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Asuserrole_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Asuserrole(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Alteruserstm_Alter_User_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dropuserstm_Drop_User(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Droploginstm_Drop_Login(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Alterrolestm_Alter_Role_Add_Member(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Workflow_Lparen_Rparen is a single member. Workflowname has two bare-named members, and
    ''' Workflowtype has Workflow, Parallel and Async.
    ''' </summary>
    Protected MustOverride Function CreateRule_Workflow_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowname(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowname2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowtype_Workflow(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowtype_Parallel(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowtype_Async(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Waitmode has Nowait_Global, Nowait and a bare member, and Nowait is a prefix of
    ''' Nowait_Global. Errormode has On_Error_Continue, On_Error_Stop and a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Waitmode_Nowait_Global(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Waitmode_Nowait(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Waitmode(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Errormode_On_Error_Continue(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Errormode_On_Error_Stop(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Errormode(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Workflowitem has a bare member and a Wait member. Workflowelement has four members: the bare
    ''' head, Procedure, Workflowelement2 and Workflowelement3, where the counters apply to the bare
    ''' name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Workflowitem(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitem_Wait(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowelement(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowelement_Procedure(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowelement2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowelement3(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Workflowexecparams is a suffixed-and-bare pair, and Workflowitemlist is a _Comma and bare
    ''' pair.
    ''' </summary>
    Protected MustOverride Function CreateRule_Workflowexecparams_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowexecparams(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitemlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitemlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Csv_Export_Csv_As is a single member, and Typename_Csv, earlier, is a different head.
    ''' Withoptionsoptional has two bare-named members, and Withoptions has With and
    ''' With_Lparen_Rparen.
    ''' </summary>
    Protected MustOverride Function CreateRule_Csv_Export_Csv_As(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptionsoptional(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptionsoptional2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptions_With(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptions_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Optionname has Identifier and Separator. Parameteroption has a bare member and an Eq member,
    ''' and Parameteroptionlist is a _Comma and bare pair.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionname_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Optionname_Separator(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroption(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroption_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroptionlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroptionlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Data has two bare-named members. Dataset_Dataset_Lparen_Rparen is a single member, and
    ''' Dataassigmentlist and Dataassigment_Eq use the assigment spelling.
    ''' </summary>
    Protected MustOverride Function CreateRule_Data(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Data2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataset_Dataset_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataassigmentlist_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataassigmentlist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataassigment_Eq(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Dataitemtype has five members, ending in Object, Value, Array, List and Get.
    ''' Dataitem_Lparen_Rparen follows as a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dataitemtype_Object(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataitemtype_Value(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataitemtype_Array(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataitemtype_List(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataitemtype_Get(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Dataitem_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Export_Export and Exportexcel_Excel are single members. Exceldataset has a _Comma member and
    ''' a bare member, and Datasettable_Lparen_Rparen closes this group.
    ''' </summary>
    Protected MustOverride Function CreateRule_Export_Export(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Exportexcel_Excel(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Exceldataset_Comma(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Exceldataset(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Datasettable_Lparen_Rparen(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Run_Run and Cmd_Cmd each double their head word and stand as single-member heads.
    ''' </summary>
    Protected MustOverride Function CreateRule_Run_Run(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmd_Cmd(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Cmdliteral has seven members: Integerliteral, Hexliteral, Realliteral, the bare head,
    ''' Booleanliteral, Null and Identifier. Compared with Literal, it has no Dateliteral,
    ''' File_content, Select_all or Undefined member and adds Identifier.
    ''' </summary>
    Protected MustOverride Function CreateRule_Cmdliteral_Integerliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Hexliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Realliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Booleanliteral(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Null(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Identifier(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    ''' <summary>
    ''' Cmdliterallist and Cmdliterallist2 are the last two obligations. A concrete subclass must
    ''' override them, and every member above, before it can be instantiated.
    ''' </summary>
    Protected MustOverride Function CreateRule_Cmdliterallist(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliterallist2(Tokens As IEnumerable(Of Token), ByVal config As Config) As Object

End Class
