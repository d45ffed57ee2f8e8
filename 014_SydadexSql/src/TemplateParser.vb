' Declares an abstract base, visible only inside its assembly, that extends GoldParser.Parser and
' requires any concrete subclass to implement a long run of protected factory functions with one
' shared shape: a sequence of GoldParser.Token values and a Config go in, and an untyped Object
' comes out. The class declares no fields and no method bodies, so all behaviour, shared data and
' call order belong to the overrides and to the inherited parser. Results travel as Object, so any
' link between the value one hook returns and the value another expects exists only through casts
' in the implementations. Each name is CreateRule_ followed by a word, sometimes with a numeric or
' underscore-joined suffix that tells apart names that would otherwise be the same.
Partial Friend MustInherit Class TemplateParser
    Inherits GoldParser.Parser

    ''' <summary>
    ''' Every declaration from here to the end is MustOverride. A derived class that leaves out even
    ''' one of them cannot be created with New unless it is itself marked MustInherit. Adding a
    ''' declaration here means each concrete subclass needs a new Overrides before the build
    ''' succeeds, and deleting one turns the matching Overrides into a compile error because nothing
    ''' is left to override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Inicio(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The two Inicio_Crono_deserialize declarations differ only by the trailing _into, and both
    ''' take exactly the same parameters. An implementation that swaps their bodies still compiles,
    ''' so match each override to its full name rather than to its position in the list.
    ''' </summary>
    Protected MustOverride Function CreateRule_Inicio_Crono_deserialize(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Inicio_Crono_deserialize_into(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Tokens is passed ByVal, but its value is a reference to a sequence. An override that assigns
    ''' a new sequence to the parameter changes only its own local reference, while enumerating the
    ''' parameter reads the same sequence the caller passed in.
    ''' </summary>
    Protected MustOverride Function CreateRule_Inicio_Crono_clean_code(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' A plain name and the same name with a trailing 2, as with Programa and Programa2, are two
    ''' unrelated methods to the language, because the digit is part of the identifier. Both need
    ''' overrides, and neither calls the other unless an implementation makes it do so.
    ''' </summary>
    Protected MustOverride Function CreateRule_Programa(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Programa2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' IEnumerable offers forward enumeration only, with no indexer and no stored count. To reach
    ''' the third token an override must walk there: Tokens.ElementAt(2) from LINQ steps past
    ''' positions 0 and 1 first, and Tokens.Count() walks the whole sequence. Code that does both
    ''' walks it twice.
    ''' </summary>
    Protected MustOverride Function CreateRule_Sqlstms(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstms2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Because the return type is Object, an override may hand back any type, and value types are
    ''' boxed on the way out. A caller that casts the result to the wrong type fails only at run
    ''' time with an InvalidCastException, never at compile time.
    ''' </summary>
    Protected MustOverride Function CreateRule_Object_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Object(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' config reaches each hook as an argument on every call and is not stored in a field by this
    ''' class. An override therefore sees whichever Config the caller supplies for that call, and it
    ''' cannot read a Config from an earlier call unless the subclass keeps one itself.
    ''' </summary>
    Protected MustOverride Function CreateRule_Deserializable(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Deserializable2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Stringvalue appears twice, once with _Stringliteral and once with _Textliteral, and
    ''' Textliteralvalue_Textliteral follows. These are three separate overrides even though their
    ''' suffixes overlap, because a shared suffix creates no link between methods.
    ''' </summary>
    Protected MustOverride Function CreateRule_Stringvalue_Stringliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Stringvalue_Textliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Textliteralvalue_Textliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Stringlist_Comma and Stringlist begin a pattern that recurs through the class: a name ending
    ''' in _Comma declared beside the same prefix without it. Each such pair is two independent
    ''' abstract members, so implementing one does not satisfy the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Stringlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Stringlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Eleven declarations, from here through CreateRule_Literal2, begin with CreateRule_Literal.
    ''' Their suffixes cover integer, hex, real, date and boolean literals, File_content, Null,
    ''' Select_all and Undefined, plus the bare name and a bare 2. Because they share one signature,
    ''' the compiler cannot tell a maintainer that two of their bodies have been exchanged.
    ''' </summary>
    Protected MustOverride Function CreateRule_Literal_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Hexliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Realliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Dateliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Booleanliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' File_content and Select_all keep an underscore inside the suffix, so the full identifiers
    ''' are CreateRule_Literal_File_content and CreateRule_Literal_Select_all. An override has to
    ''' repeat these underscores, although VB ignores differences of letter case when it matches the
    ''' name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Literal_File_content(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Select_all(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal_Undefined(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literal2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Negativeliteral is declared only with a Minus suffix, once for Integerliteral and once for
    ''' Realliteral. There is no plain CreateRule_Negativeliteral member, so a search for one by
    ''' that name finds nothing.
    ''' </summary>
    Protected MustOverride Function CreateRule_Negativeliteral_Minus_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Negativeliteral_Minus_Realliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The four Expressionliteral declarations combine numbering with a _Plus suffix: the plain
    ''' name, 2, _Plus and 3, in that order. Declaration order has no effect on which override runs;
    ''' only the exact name does.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionliteral2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionliteral_Plus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionliteral3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' This is the only member whose prefix is Expressionliteraldefinition. Expressiondefinition,
    ''' declared next with its own plain-and-2 pair, is a different prefix and shares nothing with
    ''' it but the signature.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionliteraldefinition_Expression_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressiondefinition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressiondefinition2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The two Expressionlistvalue hooks are told apart only by their longer suffixes,
    ''' _Expression_list_Lparen_Rparen and _Lbrace_Rbrace. Neither has a plain counterpart.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionlistvalue_Expression_list_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlistvalue_Lbrace_Rbrace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Six hooks start with CreateRule_Value: two carry the _Lparen_Rparen suffix, the second with
    ''' a trailing 2, and four run from the bare name up to Value4. The 2 on Value_Lparen_Rparen2
    ''' belongs to that suffixed name and has no tie to Value2.
    ''' </summary>
    Protected MustOverride Function CreateRule_Value_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Value_Lparen_Rparen2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Value(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Value2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Value3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Value4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Specialvalue runs from the bare name through Specialvalue4 with nothing between the prefix
    ''' and the digit. That is four overrides whose names a subclass must spell exactly, and any of
    ''' them may return Nothing as far as the compiler is concerned.
    ''' </summary>
    Protected MustOverride Function CreateRule_Specialvalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialvalue2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialvalue3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialvalue4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Eight declarations begin with Objectliteral: the bare name, four with word suffixes
    ''' (Object_type, Directory, Parameter_list_Lparen_Rparen and Where_Lparen_Rparen), then 2, 3
    ''' and 4. The numbered ones come after the suffixed ones, which only affects where a reader
    ''' finds them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Objectliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral_Object_type(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral_Directory(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral_Parameter_list_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral_Where_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectliteral4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Genericliteral and Genericliteral2 are another plain-and-2 pair. As with the others, calling
    ''' MyBase.CreateRule_Genericliteral from an override is a compile error, because a MustOverride
    ''' member has no base body to run.
    ''' </summary>
    Protected MustOverride Function CreateRule_Genericliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Genericliteral2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Listvalue_Lparen_Rparen has no plain partner, while the Emptyablelist pair that follows
    ''' does. An Overrides for either must itself be declared Protected, because VB requires an
    ''' override to keep the access level of the member it replaces.
    ''' </summary>
    Protected MustOverride Function CreateRule_Listvalue_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyablelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyablelist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Objecttype is declared with an _Identifier suffix and without one. The following
    ''' Reservedtypes family has three suffixed members, Snowflake, Database and Table, and no bare
    ''' Reservedtypes member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Objecttype_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objecttype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedtypes_Snowflake(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedtypes_Database(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedtypes_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' List, List2 and List3 run directly into the Literallist_Comma and Literallist pair. A
    ''' three-member run like this still means three overrides, and renaming one declaration here
    ''' breaks only the subclass method with the matching name.
    ''' </summary>
    Protected MustOverride Function CreateRule_List(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_List2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_List3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literallist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Literallist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Propertyname comes with an _Identifier suffix and without one, and Reservedword_To stands
    ''' alone. Single-member prefixes such as Reservedword_To add one required override each, the
    ''' same as members of larger families.
    ''' </summary>
    Protected MustOverride Function CreateRule_Propertyname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyname(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Reservedword_To(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Names built on Assigment (Propertyassigment, Assigment, Assigmentlist,
    ''' Optionalassigmentlist, and later Columnassigmentlist and Columnassigment) are spelled that
    ''' way in every such declaration, while Variableassignmentlist and Variableassignment_Eq use
    ''' Assignment. An Overrides must reproduce whichever spelling its member has, or it will not
    ''' bind.
    ''' </summary>
    Protected MustOverride Function CreateRule_Propertyassigment_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Propertyvalue and Propertyvalue2 take the same token sequence type, but nothing here says
    ''' how many tokens each receives. An override that assumes a length should check it, for
    ''' example with Tokens.Count() or Tokens.ElementAtOrDefault, instead of relying on ElementAt,
    ''' which throws when the position is past the end.
    ''' </summary>
    Protected MustOverride Function CreateRule_Propertyvalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Propertyvalue2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assigment(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assigment2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assigmentlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assigmentlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalassigmentlist and Optionalassigmentlist2 form a plain-and-2 pair. An override that
    ''' returns Nothing here, as another may elsewhere, hands Nothing to whatever code consumes the
    ''' Object, and nothing in this class replaces it with an empty value.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalassigmentlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalassigmentlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Dictionary_Dictionary_Lparen_Rparen repeats its prefix word in the suffix. The whole string
    ''' is one identifier, and the repetition has no meaning to the compiler.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dictionary_Dictionary_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The Variableassignment members break from the Assigment spelling used above. A text search
    ''' for Assigment will not find Variableassignmentlist_Comma, Variableassignmentlist or
    ''' Variableassignment_Eq.
    ''' </summary>
    Protected MustOverride Function CreateRule_Variableassignmentlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Variableassignmentlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Variableassignment_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Expressionorrows and Expressionorrows2 are followed by Filelocation with _Uri and _File
    ''' suffixes and by the Filelocationorstring pair. That makes six hooks, each needing its own
    ''' Protected Overrides Function in a concrete subclass.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionorrows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorrows2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocation_Uri(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocation_File(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocationorstring(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Filelocationorstring2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Typename_Identifier is separate from the Type family that follows, although the names start
    ''' alike. Type and Typename are different prefixes, and no override of one stands in for the
    ''' other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Typename_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Type has five members: the bare name, two with Lparen and Integerliteral suffixes (one
    ''' adding Comma_Integerliteral), one with the single run-together word Lparenmaxrparen, and
    ''' Type2. The run-together suffix has no underscores, so an override named with them would not
    ''' match.
    ''' </summary>
    Protected MustOverride Function CreateRule_Type(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Type_Lparen_Integerliteral_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Type_Lparenmaxrparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Type2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalarray appears with an _Array suffix and without one. Each override must return
    ''' Object, because VB does not let an Overrides narrow the return type of the member it
    ''' replaces.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalarray_Array(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalarray(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Taggedsqlstm is a single member, followed directly by the Sqlstm family. Despite the shared
    ''' ending they are unrelated identifiers.
    ''' </summary>
    Protected MustOverride Function CreateRule_Taggedsqlstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Eleven members begin with CreateRule_Sqlstm: the bare name, Sqlstm2 through Sqlstm10, and
    ''' Sqlstm_Semi. Since the digits only make the names different, a maintainer changing one
    ''' numbered variant has to find its override by exact name, because the signature gives no hint
    ''' which one it is.
    ''' </summary>
    Protected MustOverride Function CreateRule_Sqlstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm6(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm7(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm8(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm9(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sqlstm10(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Sqlstm_Semi ends the Sqlstm run with a word suffix rather than a digit, so it does not
    ''' follow Sqlstm10 in any numbering a reader might expect.
    ''' </summary>
    Protected MustOverride Function CreateRule_Sqlstm_Semi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Actionstm runs from the bare name to Actionstm5, and Declareobject_Exclam follows alone.
    ''' Five numbered variants with identical parameters are an easy place for bodies to be pasted
    ''' into the wrong method without the compiler noticing.
    ''' </summary>
    Protected MustOverride Function CreateRule_Actionstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Actionstm5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Declareobject_Exclam(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Query, Query2 and Query3 are followed by the single Selectdynamic_Selectdynamic, whose
    ''' suffix repeats its prefix. Every one of them returns Object, so whatever an override builds
    ''' reaches its caller without a static type.
    ''' </summary>
    Protected MustOverride Function CreateRule_Query(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Query2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Query3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectdynamic_Selectdynamic(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Nineteen members begin with CreateRule_Dml, from the bare name through Dml19, with no word
    ''' suffixes. Adding a twentieth here would force every concrete subclass to add one more
    ''' override before it compiles again.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dml(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml6(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml7(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml8(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml9(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml10(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml11(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml12(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml13(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml14(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml15(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml16(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml17(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml18(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dml19(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Development runs from the bare name to Development11, eleven members with identical
    ''' signatures. Declaration order has no bearing on dispatch: the overrides may appear in any
    ''' order in a subclass as long as the names match.
    ''' </summary>
    Protected MustOverride Function CreateRule_Development(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development6(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development7(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development8(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development9(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development10(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Development11(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Declarationstm is declared once, with no numbered or suffixed partner, right before the Ddl
    ''' family.
    ''' </summary>
    Protected MustOverride Function CreateRule_Declarationstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Ddl runs from the bare name to Ddl17, seventeen members. An intermediate class declared
    ''' MustInherit may implement some of them and leave the rest to a further subclass. Only the
    ''' class that is finally instantiated must have all of them overridden along its chain.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ddl(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl6(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl7(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl8(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl9(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl10(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl11(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl12(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl13(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl14(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl15(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl16(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ddl17(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Createstm runs from the bare name through Createstm12, twelve members, and Dmlorddl follows
    ''' with three more. Together with Sqlstm, Dml, Development and Ddl, these numbered runs make up
    ''' much of the first part of the class.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm6(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm7(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm8(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm9(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm10(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm11(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createstm12(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dmlorddl(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dmlorddl2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dmlorddl3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Freesqlstm_Sql and the Beginstm and Begintrystm members carry their extra words in the
    ''' suffix only. Begintrystm_Begin_Try_End and Beginstm_Begin_End are different identifiers even
    ''' though one suffix contains the other's words.
    ''' </summary>
    Protected MustOverride Function CreateRule_Freesqlstm_Sql(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Beginstm_Begin_End(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Begintrystm_Begin_Try_End(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalcatch appears with a Begincatch_End suffix and bare, and the Try and Catch pairs
    ''' that follow each mix one suffixed and one bare member. That is six overrides for this
    ''' stretch, all with the same parameter list.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalcatch_Begincatch_End(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcatch(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Try_Try(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Try(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Catch_Catch(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Catch(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Starttransactionstm has two members, _Start_Transaction and _Begin_Transaction, and no bare
    ''' form. The Commitstm and Rollbackstm declarations that follow each have a single suffixed
    ''' member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Starttransactionstm_Start_Transaction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Starttransactionstm_Begin_Transaction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Commitstm_Commit(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Rollbackstm_Rollback(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Transaction_Transaction and Transaction form a suffixed-and-bare pair. The Throwstm,
    ''' Raisestm and Throwargument members that follow add five more, with Throwargument in a
    ''' plain-and-2 pair.
    ''' </summary>
    Protected MustOverride Function CreateRule_Transaction_Transaction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Transaction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Throwstm_Throw(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Raisestm_Raiserror_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Throwargument(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Throwargument2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Unionstm and Unionstm2 differ by a digit, while Union_Union_All and Union_Union differ by a
    ''' word. All four are separate abstract members that do not overload one another, since their
    ''' names differ.
    ''' </summary>
    Protected MustOverride Function CreateRule_Unionstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unionstm2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Union_Union_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Union_Union(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Six members begin with Selectstm: _Select, _Select_Semi, the bare name, _Select2,
    ''' _Select_Where and _Select3. The digits here attach to the _Select suffix, so
    ''' Selectstm_Select2 and a bare Selectstm2 would be different names, and only the former is
    ''' declared.
    ''' </summary>
    Protected MustOverride Function CreateRule_Selectstm_Select(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select_Semi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select_Where(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectstm_Select3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Fromclause has four members with From-based suffixes (_From_Database, _From_Schema, _From
    ''' and _From2) and no bare form. The Optionaldatabasename run of three that follows is bare, 2
    ''' and 3.
    ''' </summary>
    Protected MustOverride Function CreateRule_Fromclause_From_Database(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fromclause_From_Schema(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fromclause_From(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fromclause_From2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldatabasename(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldatabasename2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldatabasename3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Customselect runs from the bare name to Customselect5, and Columns stands alone after it. A
    ''' subclass that seals one of these with NotOverridable Overrides keeps its own further
    ''' subclasses from replacing that body.
    ''' </summary>
    Protected MustOverride Function CreateRule_Customselect(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Customselect2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Customselect3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Customselect4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Customselect5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Tag_Ltlt_Gtgt and Tag are a suffixed-and-bare pair, followed by Columnnamelist_Comma,
    ''' Columnnamelist and Columnname_Identifier. Each name must match its Overrides exactly apart
    ''' from letter case.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tag_Ltlt_Gtgt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tag(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnnamelist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnnamelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Columnlist, Columnalias and the Column family follow one after another. Column itself has
    ''' five members: bare, _Calculate, _Computed, _Eq and Column2. Column2 and the suffixed names
    ''' are independent of each other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columnlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnalias(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnalias2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Column(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Calculate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Computed(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Column_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Column2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Simplecolumn, Simplecolumnproperties and the Simplecolumnlist pair share the Simplecolumn
    ''' start but are four unrelated members. Columnproperties, declared after them, starts with a
    ''' different word.
    ''' </summary>
    Protected MustOverride Function CreateRule_Simplecolumn(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Simplecolumnproperties(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Simplecolumnlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Simplecolumnlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnproperties(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Bundle is paired with Bundle_Bundle, and Bundletype has five members: _None, _Remove,
    ''' _Function_Identifier, _Calculate and the bare name. _Function_Identifier joins two words in
    ''' one suffix, which an override must reproduce.
    ''' </summary>
    Protected MustOverride Function CreateRule_Bundle_Bundle(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bundle(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_None(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_Remove(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_Function_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype_Calculate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bundletype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Nomerge has _No_merge, _Nominusmerge and a bare form, so the two suffixes differ in their
    ''' underscore and in the added minus word. Nogroup follows with a _No_group member and a bare
    ''' one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Nomerge_No_merge(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nomerge_Nominusmerge(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nomerge(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nogroup_No_group(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nogroup(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Defaultcombinevalue_Defaultminusvalue and Defaultcombinevalue form a pair, followed by the
    ''' Columnassigment trio that keeps the Assigment spelling noted above.
    ''' </summary>
    Protected MustOverride Function CreateRule_Defaultcombinevalue_Defaultminusvalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultcombinevalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnassigmentlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnassigmentlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnassigment_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Restriction has _All, _Distinct and a bare member, and Top has a bare name and Top2.
    ''' Topargument then runs from bare to Topargument5, five more hooks with the shared signature.
    ''' </summary>
    Protected MustOverride Function CreateRule_Restriction_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Restriction_Distinct(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Restriction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Top(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Top2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topargument5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Rown_Row_Integerliteral, Skipn_Skip_Integerliteral and Topn_Top_Integerliteral each stand
    ''' alone. Topn and the earlier Top are different prefixes, so an override of one is not an
    ''' override of the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Rown_Row_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Skipn_Skip_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topn_Top_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Duplicates_Duplicates stands alone. Only and Percent each pair a suffixed member with a bare
    ''' one, and Topover closes the run as a single member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Duplicates_Duplicates(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Only_Only(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Only(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Percent_Percent(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Percent(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Topover(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Comparestm_Compare and Combinestm_Combine are single members. Combineby, Calculatecombine
    ''' and Combineoptions each pair a suffixed and a bare form, six hooks in all.
    ''' </summary>
    Protected MustOverride Function CreateRule_Comparestm_Compare(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combinestm_Combine(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineby_By(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineby(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Calculatecombine_Calculate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Calculatecombine(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptions_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptions(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Combineoptionjointype has four suffixed members, _Left_Join, _Full_Join, _Inner_Join and
    ''' _Union_All, and no bare form. An implementation cannot fall back to a bare
    ''' Combineoptionjointype override, because none exists.
    ''' </summary>
    Protected MustOverride Function CreateRule_Combineoptionjointype_Left_Join(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Full_Join(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Inner_Join(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Combineoptionjointype_Union_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Rows has three members, _Rows_Lparen_Rparen, _Column and _Row, with no bare form. The
    ''' Celllist pair, Row_Lparen_Rparen and the Rowlist pair follow, so Rows, Row and Rowlist are
    ''' three separate prefixes.
    ''' </summary>
    Protected MustOverride Function CreateRule_Rows_Rows_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Rows_Column(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Rows_Row(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Celllist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Celllist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Row_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Rowlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Rowlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalcomma_Comma and Optionalcomma form a pair. The Cell family that follows has three
    ''' members, bare, _Eq and Cell2, and Cell2 is a different method from Cell_Eq.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalcomma_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcomma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cell(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cell_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cell2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Selectintegers, Selectfile, Withcolumnnames and Separator each bring one or two members.
    ''' Separator_Separator repeats its prefix, and Optionname_Separator near the end of the class
    ''' is a different identifier that happens to share the ending.
    ''' </summary>
    Protected MustOverride Function CreateRule_Selectintegers_Integers_Between_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Selectfile_File(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withcolumnnames_With_Column_Names(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withcolumnnames(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Separator_Separator(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Separator(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Selectinformation_Information_In is single. Informationtype has four suffixed members,
    ''' _Tables, _Columns, _Routines and _Statements, and no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Selectinformation_Information_In(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Informationtype_Tables(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Informationtype_Columns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Informationtype_Routines(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Informationtype_Statements(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' File and Fileid_File are different prefixes. The _File suffix on Fileid_File does not tie it
    ''' to the bare CreateRule_File hook or to Filelocation_File above.
    ''' </summary>
    Protected MustOverride Function CreateRule_File(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fileid_File(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Selectdifferences and Differencesoptions are followed by the Withstm pair, the Withlist pair
    ''' and the Withitem pair, whose second member adds a 2 after _Lparen_Rparen. Each pair is two
    ''' abstract members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Selectdifferences_Differences_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Differencesoptions_With_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Differencesoptions(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withstm_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withstm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withitem_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withitem_Lparen_Rparen2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Databasename_Identifier and Tablename_Identifier share a suffix but nothing else.
    ''' Materialize and Materializeinto, declared next, each pair a suffixed and a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Databasename_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablename_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Materialize_Materialize(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Materialize(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Materializeinto_Into(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Materializeinto(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The table alias members (the Tablealias pair, Tablealiasname_Identifier and the
    ''' Optionaltablealiasname pair) sit together. Tablenameasalias, declared a few lines later, is
    ''' a different prefix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tablealias(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealias2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealiasname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltablealiasname(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltablealiasname2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Tablenamelist and Fromtablelist each have a _Comma and a bare member. The names are close
    ''' but distinct, so renaming one does not affect the other's override.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tablenamelist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablenamelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fromtablelist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fromtablelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablenameasalias(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The Emptyableexpressionlist and Expressionlistoptional pairs both involve expression lists
    ''' by name, but they are four independent members. Their overrides may return different object
    ''' types, because the declared type is only Object.
    ''' </summary>
    Protected MustOverride Function CreateRule_Emptyableexpressionlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyableexpressionlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlistoptional_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlistoptional(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Fromtable is a single member. The Resultset family that follows has five: bare,
    ''' _Lparen_Rparen, Resultset2, _Openrowset_Lparen_Rparen and _Union_Lparen_Rparen.
    ''' </summary>
    Protected MustOverride Function CreateRule_Fromtable(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset_Openrowset_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Resultset_Union_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Subquery runs bare, 2 and 3, then Tablefilter and Tablecolumns each pair a long suffixed
    ''' member with a bare one. Tablecolumns and the earlier Columns are separate prefixes.
    ''' </summary>
    Protected MustOverride Function CreateRule_Subquery(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Subquery2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Subquery3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablefilter_Filter_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablefilter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablecolumns_Columns_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablecolumns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The Optionaladd, Joinlist and Optionaljoinlist pairs give six hooks. Joinlist and
    ''' Optionaljoinlist differ by a leading word, so they are not the same prefix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaladd_Add(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladd(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Joinlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Joinlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaljoinlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaljoinlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Join has five suffixed members, _Join, _Cross_Join, _Cross_Apply, _Outer_Apply and a long
    ''' _Unpivot suffix, and no bare form. The _Unpivot suffix includes two _Lparen and two _Rparen
    ''' segments, all of which an override must repeat.
    ''' </summary>
    Protected MustOverride Function CreateRule_Join_Join(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Cross_Join(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Cross_Apply(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Outer_Apply(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Crossfromtable is bare and also has a _Where_Lparen_Rparen form. On has _On and _Using
    ''' members, and Optionalon, Usingdefinition and Usingoption each come in pairs.
    ''' </summary>
    Protected MustOverride Function CreateRule_Crossfromtable(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Crossfromtable_Where_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_On_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_On_Using(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalon(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalon2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Usingdefinition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Usingdefinition_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Usingoption_Option_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Usingoption(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Option_Between and Option are a pair. The Columnandaliaslist pair, Columnandalias and the
    ''' Optionalcolumnname pair follow, five hooks whose names all begin with Column or Optional.
    ''' </summary>
    Protected MustOverride Function CreateRule_Option_Between(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Option(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnandaliaslist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnandaliaslist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnandalias(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnname(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnname2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Checksnowflake and Checksnowflakelimit each pair a suffixed member with a bare one. The
    ''' limit variant's suffix is _Limit_Integerliteral, and the earlier Reservedtypes_Snowflake is
    ''' unrelated despite the shared word.
    ''' </summary>
    Protected MustOverride Function CreateRule_Checksnowflake_Check_Snowflake(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Checksnowflake(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Checksnowflakelimit_Limit_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Checksnowflakelimit(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Whenpredicate_When and Whenpredicate form a pair. Jointype then has six suffixed members,
    ''' _Inner, _Left, _Right, _Full, _Anti and _Semi, with no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Whenpredicate_When(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whenpredicate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Jointype_Inner(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Jointype_Left(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Jointype_Right(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Jointype_Full(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Jointype_Anti(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Jointype_Semi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Remote and Outer each pair a suffixed member with a bare one. Joinsubtype has _Multi,
    ''' _Lookup, _Filter and a bare member, four overrides in all.
    ''' </summary>
    Protected MustOverride Function CreateRule_Remote_Remote(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Remote(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Outer_Outer(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Outer(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Joinsubtype_Multi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Joinsubtype_Lookup(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Joinsubtype_Filter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Joinsubtype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Whereclause has a suffixed and a bare member. Groupclause has three: _Group_By,
    ''' _Group_By_All and bare. Group_By_All extends Group_By with one more word, and they are still
    ''' separate identifiers.
    ''' </summary>
    Protected MustOverride Function CreateRule_Whereclause_Where(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whereclause(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Groupclause_Group_By(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Groupclause_Group_By_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Groupclause(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Orderby_Order_By has no bare partner, while Optionalorderby has a bare member and a 2. The
    ''' Orderlist pair, the Orderitem pair and the three-member Sorttype family (_Asc, _Desc, bare)
    ''' complete the ordering-related names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Orderby_Order_By(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalorderby(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalorderby2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orderlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orderlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orderitem(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orderitem_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sorttype_Asc(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sorttype_Desc(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Sorttype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Havingclause and Qualifyclause each have a suffixed and a bare member. Expressionorpredicate
    ''' then has _And, _Or and a bare form, the same suffix pattern Predicateconcat uses later.
    ''' </summary>
    Protected MustOverride Function CreateRule_Havingclause_Having(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Havingclause(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Qualifyclause_Qualify(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Qualifyclause(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicate_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicate_Or(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Predicatelistadvanced is a single member, and the Predicateadvanced family that follows has
    ''' twenty-six. These numbers are easy to confuse when overriding: the two names differ only by
    ''' the word list.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicatelistadvanced(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Predicateadvanced's twenty-six members repeat, in the same order, the twenty-five suffixes
    ''' of the Predicate family declared further down, plus one more, _Is_In_Lparen_Rparen. A
    ''' subclass therefore needs one more Predicateadvanced override than Predicate overrides.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateadvanced_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Lt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Lteq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Gt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Gteq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Ltgt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Exclameq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Ends_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Starts_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Contains(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Contains_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Like(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Between_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Undefined(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Select_all(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_In_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_In(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' In_Lparen_Rparen2 ends with a digit after the suffix, making it distinct from
    ''' In_Lparen_Rparen. The two sit one declaration apart with the bare _In between them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateadvanced_In_Lparen_Rparen2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_That_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Exists_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' _Is_In_Lparen_Rparen is the Predicateadvanced member that has no counterpart in the
    ''' Predicate family. Keeping the two families in sync by copying suffixes would miss it in one
    ''' direction.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced_Is_Distinct_From(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateadvanced(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionaladditionallimitadvanced has _Lt, _Lteq, _Eq and bare forms, matching the four
    ''' Optionaladditionallimit members declared later. The -advanced and plain forms are separate
    ''' overrides that do not share a body unless an implementation makes them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Lt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Lteq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimitadvanced(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The Exclusiveoptional pair and the Exclusive pair (_Exclusive and _Excl) are followed by
    ''' Inclusive with _Inclusive, _Incl and a bare member. So Exclusive has no bare form while
    ''' Inclusive does.
    ''' </summary>
    Protected MustOverride Function CreateRule_Exclusiveoptional(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Exclusiveoptional2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Exclusive_Exclusive(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Exclusive_Excl(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Inclusive_Inclusive(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Inclusive_Incl(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Inclusive(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Expressionadvanced has four members, _Plus, _Minus, bare and _Times, while the Expression
    ''' family further down has only the first three. The extra _Times member here is one more
    ''' override with no plain counterpart.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionadvanced_Plus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionadvanced_Minus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionadvanced(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionadvanced_Times(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Multexpressionadvanced (_Times, _Div, _Percent, bare) and Unaryexpadvanced (_Minus, _Plus,
    ''' _Tilde, bare) match the suffixes of Multexpression and Unaryexp below.
    ''' Expressionadvanced_Times and Multexpressionadvanced_Times share a suffix but are different
    ''' methods.
    ''' </summary>
    Protected MustOverride Function CreateRule_Multexpressionadvanced_Times(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpressionadvanced_Div(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpressionadvanced_Percent(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpressionadvanced(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced_Minus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced_Plus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced_Tilde(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexpadvanced(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Predicateconcat uses the same _And, _Or and bare suffixes as Expressionorpredicate above.
    ''' Not_Not and Not then form a pair with the same signature as everything else.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicateconcat_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateconcat_Or(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicateconcat(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Not_Not(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Not(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The Predicate family has twenty-five members, ending with the bare CreateRule_Predicate.
    ''' Each suffix except _Is_In_Lparen_Rparen also appears on Predicateadvanced, so a change of
    ''' parameters or return type here, if ever made, would need the same change there to keep the
    ''' families alike.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicate_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Lt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Lteq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Gt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Gteq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Ltgt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Exclameq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Ends_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Starts_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Contains(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Ends_With_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Starts_With_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Contains_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Like(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Between_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Undefined(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Select_all(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_In_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_In(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' In_Lparen_Rparen2 mirrors the same-named Predicateadvanced member. Its trailing 2 belongs to
    ''' the suffix, not to the Predicate prefix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Predicate_In_Lparen_Rparen2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_That_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Exists_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate_Is_Distinct_From(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Predicate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionaladditionallimit's _Lt, _Lteq, _Eq and bare members match the -advanced set above.
    ''' The Thatsubquery pair follows, and its bare and 2 forms complete the predicate-related
    ''' names.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionaladditionallimit_Lt(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimit_Lteq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimit_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaladditionallimit(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Thatsubquery(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Thatsubquery2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Expressionlist_Comma and Expressionlist are followed by Expression with _Plus, _Minus and
    ''' bare. Expression has no _Times member, unlike Expressionadvanced.
    ''' </summary>
    Protected MustOverride Function CreateRule_Expressionlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expression_Plus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expression_Minus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expression(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Multexpression (_Times, _Div, _Percent, bare) and Unaryexp (_Minus, _Plus, _Tilde, bare)
    ''' give eight hooks that parallel the -advanced families. Overriding one family does not supply
    ''' the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Multexpression_Times(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression_Div(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression_Percent(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Multexpression(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp_Minus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp_Plus(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp_Tilde(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unaryexp(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Collation_Collate stands alone. The Optionalcollation pair and Collationname, with
    ''' _Identifier and _Default forms, follow, and Collationname has no bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Collation_Collate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcollation(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcollation2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Collationname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Collationname_Default(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Columnfilterclause has three suffixed members, _Where_Lparen_Rparen, _Case_Lparen_Rparen and
    ''' _Filter_Lparen_Rparen, plus a bare one. Additionaltable then pairs a _Using_Lparen_Rparen
    ''' form with a bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columnfilterclause_Where_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnfilterclause_Case_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnfilterclause_Filter_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnfilterclause(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Additionaltable_Using_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Additionaltable(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Emptyableexpressionorpredicatelist comes as bare and 2. Expressionorpredicatelist declares
    ''' its bare member before its _Comma member, the reverse of the _Comma-first order used by most
    ''' lists here; the order has no effect on the code.
    ''' </summary>
    Protected MustOverride Function CreateRule_Emptyableexpressionorpredicatelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Emptyableexpressionorpredicatelist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicatelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Expressionorpredicatelist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Specialfunction has seven members: _Cast_Lparen_As_Rparen, _Convert_Lparen_Comma_Rparen,
    ''' four combinations of Lparen, Comma and Rparen (one ending in 2), and the bare name.
    ''' Specialfunctionname follows with _Left, _Right, _Replace and _Concat and no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Specialfunction_Cast_Lparen_As_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Comma_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction_Lparen_Rparen2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Left(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Right(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Replace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Specialfunctionname_Concat(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The Optionalover pair, Over_Over_Lparen_Rparen and Overdefinition sit together. Over and
    ''' Overdefinition are different prefixes, and an override of one does not satisfy the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalover(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalover2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Over_Over_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Overdefinition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Dbfunction and Dbfunction2 form a pair, and String_agg_String_agg_Lparen_Rparen keeps an
    ''' underscore inside both its prefix and its suffix. An override must spell all of them, or the
    ''' compiler reports both an unimplemented member and a method that overrides nothing.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dbfunction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dbfunction2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_String_agg_String_agg_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Withingroup pairs a long suffixed member, which carries Within, Group, Lparen, Order, By and
    ''' Rparen, with a bare one. The Partitionlist and Optionalcolumnnamelist pairs follow, each
    ''' bare and 2.
    ''' </summary>
    Protected MustOverride Function CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withingroup(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Partitionlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Partitionlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnnamelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalcolumnnamelist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Partitionword_Partition and the Optionalby pair are three more hooks. Partitionword and the
    ''' later Partition_Partition_Lparen_Rparen start with different words, so one override does not
    ''' stand in for the other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Partitionword_Partition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalby_By(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalby(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Framing has six members: bare, four with row-related suffixes (_Previous_Rows, _All_Rows,
    ''' _Next_Row, _Previous_Row) and Framing2. _Previous_Rows and _Previous_Row differ by one
    ''' letter, an easy place to attach an override to the wrong name.
    ''' </summary>
    Protected MustOverride Function CreateRule_Framing(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_Previous_Rows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_All_Rows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_Next_Row(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framing_Previous_Row(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framing2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Frametype has _Rows and _Range and no bare form. The Framerange pair, Start and
    ''' Between_Between_And then give four more single or paired hooks.
    ''' </summary>
    Protected MustOverride Function CreateRule_Frametype_Rows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Frametype_Range(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framerange(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Framerange2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Start(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Between_Between_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Bound has five suffixed members and no bare form. _Unbounded_Preceding and
    ''' _Unbounded_Following differ only in their last word, as do _Integerliteral_Preceding and
    ''' _Integerliteral_Following, so those pairs are where swapped bodies are most likely.
    ''' </summary>
    Protected MustOverride Function CreateRule_Bound_Unbounded_Preceding(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Integerliteral_Preceding(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Current_Row(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Integerliteral_Following(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bound_Unbounded_Following(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Case has four members: _Case_End and three Iflparen forms that add zero, one or two _Comma
    ''' segments before _Rparen. Iflparen is one run-together word, so an override named with
    ''' If_Lparen would not match.
    ''' </summary>
    Protected MustOverride Function CreateRule_Case_Case_End(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Case_Iflparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Case_Iflparen_Comma_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Case_Iflparen_Comma_Comma_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Casetype and Casewhenlist each come as bare and 2. Casewhen has _When_Then and _Value_When,
    ''' and Caseelse has _Else and bare, four more hooks.
    ''' </summary>
    Protected MustOverride Function CreateRule_Casetype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Casetype2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhenlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhenlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhen_When_Then(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Casewhen_Value_When(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Caseelse_Else(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Caseelse(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Tdfunctionname has four suffixed members, _Td, _Ytd, _Qtd and _Mtd, and no bare form.
    ''' Iiffunction follows with six, _Iif, _Sumif, _Maxif, _Minif, _Countif and _Avgif, also with
    ''' no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tdfunctionname_Td(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tdfunctionname_Ytd(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tdfunctionname_Qtd(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tdfunctionname_Mtd(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Iif(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Sumif(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Maxif(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Minif(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Countif(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Iiffunction_Avgif(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Style has _Comma_Integerliteral, _Comma and bare. Functionargumentsoptional comes as bare
    ''' and 2, and Functionarguments has only its _Lparen_Rparen form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Style_Comma_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Style_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Style(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Functionargumentsoptional(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Functionargumentsoptional2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Functionarguments_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Distinct pairs _Distinct with a bare member, and Argumentlist has three: _Comma, bare and 2.
    ''' Argumentitem has a bare and an _Eq form, and Windowargument stands alone.
    ''' </summary>
    Protected MustOverride Function CreateRule_Distinct_Distinct(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Distinct(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentitem(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Argumentitem_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Windowargument(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Foreachclause has _For_Each and bare. Soloifstm_If and Ifelsestm_If are separate single
    ''' members, the Else pair follows, then Whilestm_While and Breakstm_Break, seven hooks in all.
    ''' </summary>
    Protected MustOverride Function CreateRule_Foreachclause_For_Each(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Foreachclause(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Soloifstm_If(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ifelsestm_If(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Else_Else(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Else(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whilestm_While(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Breakstm_Break(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Deletestm has _Delete_From and _Delete, and Truncatestm_Truncate_Table is single. Insertstm
    ''' has _Insert_Lparen_Rparen and _Insert, and Insertvalues pairs a _Values form with a bare
    ''' one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Deletestm_Delete_From(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Deletestm_Delete(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Truncatestm_Truncate_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Insertstm_Insert_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Insertstm_Insert(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Insertvalues_Values_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Insertvalues(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Bulkstm_Bulk and Bulkinsertstm_Bulkinsert_From are separate members despite the shared Bulk
    ''' start. Withbulkinsertoptions has a bare and a _Semi form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Bulkstm_Bulk(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Bulkinsertstm_Bulkinsert_From(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withbulkinsertoptions(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withbulkinsertoptions_Semi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Truncateordeleteand has _Truncate_And, _Delete_And and bare. Updatestm follows with four
    ''' suffixed members, _Update_Set, _Update, _Updateall and _Updatehistory, and no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Truncateordeleteand_Truncate_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Truncateordeleteand_Delete_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Truncateordeleteand(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Update_Set(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Update(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Updateall(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestm_Updatehistory(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Deleteandinsertstm and Truncateandinsertstm each have one member. Mergestm has
    ''' _Merge_Using_On and _Merge, and Etlbasicoptions stands alone.
    ''' </summary>
    Protected MustOverride Function CreateRule_Deleteandinsertstm_Deleteandinsert(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Truncateandinsertstm_Truncateandinsert(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergestm_Merge_Using_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergestm_Merge(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Etlbasicoptions(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalidentity pairs a _Lparen_Rparen form with a bare one. Noaudit, Nobk and Noalter each
    ''' follow the same pattern of one suffixed and one bare member, six hooks between them.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalidentity_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalidentity(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Noaudit_No_audit(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Noaudit(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nobk_No_bk(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nobk(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Noalter_No_alter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Noalter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Mergetype has eight members: seven suffixed (_Upsert, _Clone, _Soft_Delete, _History, _All,
    ''' _Incremental, _Update) and the bare name. _Soft_Delete keeps its underscore, and _Update
    ''' here is a different identifier from Updatestm_Update above.
    ''' </summary>
    Protected MustOverride Function CreateRule_Mergetype_Upsert(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Clone(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Soft_Delete(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_History(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Incremental(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype_Update(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Mergetype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Tableasalias pairs a bare member with an _As form. The merge clause hooks that follow
    ''' (Whenmatched, Whenmatchedand, Whennotmatched, Whennotmatchedbysource) each pair a suffixed
    ''' member with a bare one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Tableasalias(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableasalias_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatched_Whenmatched_Then_Update_Set(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatched(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatchedand_And(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whenmatchedand(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' The suffix on Whennotmatched here is the longest in this stretch: Whennotmatchedthen,
    ''' Insert, Lparen, Rparen, Values, Lparen, Rparen. It has to be typed exactly, with its two
    ''' parenthesis pairs, for an override to bind.
    ''' </summary>
    Protected MustOverride Function CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatched(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysource(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Whennotmatchedbysourceaction has _Update_Set and _Delete and no bare form. All and Into each
    ''' pair a suffixed member with a bare one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Whennotmatchedbysourceaction_Update_Set(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Whennotmatchedbysourceaction_Delete(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_All_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Into_Into(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Into(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Partition_Partition_Lparen_Rparen stands alone, while Optionalpartition comes as bare and 2.
    ''' The Optionalfrom pair follows, with one suffixed and one bare member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Partition_Partition_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalpartition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalpartition2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalfrom_From(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalfrom(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Source has three members: bare, _Lparen_Rparen and Source2. Dropviewstm_Drop_View and
    ''' Createviewstm_Create_View follow as single members, then View, the Viewcontent pair and
    ''' Viewname_Identifier.
    ''' </summary>
    Protected MustOverride Function CreateRule_Source(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Source_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Source2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropviewstm_Drop_View(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createviewstm_Create_View(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_View(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Viewcontent(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Viewcontent2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Viewname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Dropextendedpropertystm and Createextendedpropertystm each have one member with a long
    ''' suffix ending in _On. Extendedpropertyvalue has _As, bare and 2, three overrides.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createextendedpropertystm_Create_Extended_Property_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyvalue_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyvalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyvalue2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Extendedpropertytarget has four suffixed members, _Procedure, _Table, _Column_Lparen_Rparen
    ''' and _Database, and no bare form. Extendedpropertyname_Identifier follows alone.
    ''' </summary>
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Column_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertytarget_Database(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Extendedpropertyname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Dropprocedurestm and Createprocedurestm are single members. Proceduretype pairs _Main with a
    ''' bare form, and Procedure and the Optionalprocedurename pair come next.
    ''' </summary>
    Protected MustOverride Function CreateRule_Dropprocedurestm_Drop_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createprocedurestm_Create_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Proceduretype_Main(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Proceduretype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalprocedurename(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalprocedurename2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Procedurebody runs bare, 2 and 3. Procedureparams pairs an _Lparen_Rparen form with a bare
    ''' one, and Procedurename_Identifier and Functionname_Identifier are separate single members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Procedurebody(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurebody2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurebody3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedureparams_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedureparams(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurename_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Functionname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Withoutlogger pairs _Without_Logger with a bare form. Parameterlist has three members
    ''' (_Comma, bare, 2) and Parameter two (bare, 2). Parameterlist2 and Parameter2 are distinct
    ''' from each other.
    ''' </summary>
    Protected MustOverride Function CreateRule_Withoutlogger_Without_Logger(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withoutlogger(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameterlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameterlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameterlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameter2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Output has _Out, _Output and bare. As has _As, _Is and bare, so CreateRule_As_Is sits beside
    ''' CreateRule_As_As, and only the last word tells them apart.
    ''' </summary>
    Protected MustOverride Function CreateRule_Output_Out(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Output_Output(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Output(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_As_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_As_Is(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Defaultvalue pairs _Eq with a bare member. Dropfunctionstm and Createfunctionstm are single
    ''' members, and Function has two forms whose suffixes differ only by a trailing _Table.
    ''' </summary>
    Protected MustOverride Function CreateRule_Defaultvalue_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultvalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropfunctionstm_Drop_Function(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createfunctionstm_Create_Function(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Function_Lparen_Rparen_Returns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Function_Lparen_Rparen_Returns_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Returnstm has _Return and _Return2, the digit attached to the suffix. Functionbody comes as
    ''' bare and 2.
    ''' </summary>
    Protected MustOverride Function CreateRule_Returnstm_Return(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Returnstm_Return2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Functionbody(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Functionbody2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Createfilestm_Create_File, Filekey and Dropfilestm_Drop_File are single members. Filekey is
    ''' a different prefix from File and Fileid declared earlier.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createfilestm_Create_File(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Filekey(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropfilestm_Drop_File(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Declarelogger_Declare_Semi, Logger_Logger, the Default pair and Loggername_Identifier all
    ''' relate to logger names. Default_Default and Defaultvalue_Eq above are unrelated members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Declarelogger_Declare_Semi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Logger_Logger(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Default_Default(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Default(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Loggername_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalparameterlist pairs an _Lparen_Rparen form with a bare one. The Loggerclauselist
    ''' pair and Loggerclause_Begin_End follow, then Clausetype runs bare through Clausetype4.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalparameterlist_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalparameterlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Loggerclauselist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Loggerclauselist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Loggerclause_Begin_End(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clausetype4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Six single members follow: Procedureinit_Procedure, Procedurefinalizization_Procedure,
    ''' Statementinit_Statement, Statementfinalizization_Statement, Initialization_Initialization
    ''' and Finalization_Finalization. The finalizization spelling in two of the prefixes must be
    ''' repeated exactly in the overrides, while Finalization_Finalization is spelled differently.
    ''' </summary>
    Protected MustOverride Function CreateRule_Procedureinit_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Procedurefinalizization_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Statementinit_Statement(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Statementfinalizization_Statement(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Initialization_Initialization(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Finalization_Finalization(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Declarestm_Declare stands alone. Declarelist and Optionaldeclarelist each come as bare and
    ''' 2, and Variabledeclaration pairs a bare member with an _Eq form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Declarestm_Declare(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Declarelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Declarelist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldeclarelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaldeclarelist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclaration(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclaration_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Variabledeclarationlist has _Comma and bare. Onoff has _On, _Off and bare, and Setstm has
    ''' _Set and _Set2, the digit again attached to the suffix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Variabledeclarationlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Variabledeclarationlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Onoff_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Onoff_Off(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Onoff(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Setstm_Set(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Setstm_Set2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Variablename_Identifier stands alone. Executestm pairs a bare member with an _Eq form, and
    ''' Executeprocedurename has bare, _Load and _Bulk.
    ''' </summary>
    Protected MustOverride Function CreateRule_Variablename_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executestm(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executestm_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executeprocedurename(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executeprocedurename_Load(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executeprocedurename_Bulk(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Executeword has _Execute and _Exec and no bare form. Execparams has _Comma, bare and 2, and
    ''' Execparam pairs a bare member with _Eq; Execparams and Execparam are different prefixes.
    ''' </summary>
    Protected MustOverride Function CreateRule_Executeword_Execute(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executeword_Exec(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Execparams_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Execparams(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Execparams2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Execparam(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Execparam_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Createtablestm has _Create_Table_Lparen_Rparen and _Create_Table. Fact, Optionalrows and
    ''' Droptablestm_Drop_Table follow, five hooks including the Fact and Optionalrows pairs.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createtablestm_Create_Table_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createtablestm_Create_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fact_Fact(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fact(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalrows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalrows2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Droptablestm_Drop_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Oralterorreplace has _Or_Alter, _Or_Replace and bare. Orreplace, declared much later, uses
    ''' the same two suffixes in the other order, and the two families are separate members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Oralterorreplace_Or_Alter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Oralterorreplace_Or_Replace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Oralterorreplace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Ifexists and Ifnotexists each pair a suffixed member with a bare one. The later
    ''' Ifnotexistsorreplace family also has an _If_Not_Exists member, which is a different
    ''' identifier.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ifexists_If_Exists(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ifexists(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexists_If_Not_Exists(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexists(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Createcolumnlist has _Comma and bare, and Createcolumn comes as bare and 2. Tableconstraint
    ''' then has _Constraint, _Index and bare.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createcolumnlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumnlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumn(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumn2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraint_Constraint(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraint_Index(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraint(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalconstraintname comes as bare and 2, and Constraintname_Identifier follows.
    ''' Tableconstraintdefinition runs bare through Tableconstraintdefinition4, four overrides.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalconstraintname(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintname2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tableconstraintdefinition4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Columndefinition is single, and Createcolumndefinition has a bare and an _As form. The
    ''' Optionaltype, Optionalconstraintlist and Constraintlist pairs follow, each bare and 2.
    ''' </summary>
    Protected MustOverride Function CreateRule_Columndefinition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumndefinition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createcolumndefinition_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionaltype2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalconstraintlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintlist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Checkconstraint_Check_Lparen_Rparen stands alone. Columnconstraint runs bare through
    ''' Columnconstraint6, six members with no word suffixes.
    ''' </summary>
    Protected MustOverride Function CreateRule_Checkconstraint_Check_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint5(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Columnconstraint6(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Nullnotnull has _Null and _Not_Null and no bare form. Identityconstraint has _Identity,
    ''' _Identity_Lparen_Comma_Rparen and _Auto_increment, again with no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Nullnotnull_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Nullnotnull_Not_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Identityconstraint_Identity(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Identityconstraint_Auto_increment(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Integervalue has _Minus_Integerliteral, _Plus_Integerliteral and _Integerliteral, three
    ''' suffixed members with no bare form. They are separate from Negativeliteral near the top,
    ''' which also has a Minus suffix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Integervalue_Minus_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Integervalue_Plus_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Integervalue_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Defaultconstraint_Default and Uniqueconstraint are single members. Uniquetype has
    ''' _Primary_Key, _Unique and _Nonunique, and Clusteredtype has _Clustered, _Nonclustered and
    ''' bare.
    ''' </summary>
    Protected MustOverride Function CreateRule_Defaultconstraint_Default(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Uniqueconstraint(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Uniquetype_Primary_Key(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Uniquetype_Unique(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Uniquetype_Nonunique(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clusteredtype_Clustered(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clusteredtype_Nonclustered(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Clusteredtype(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Constraintcolumns pairs an _Lparen_Rparen form with a bare one. Foreignconstraint_References
    ''' and Defaultcolumnconstraint_For are single members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Constraintcolumns_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Foreignconstraint_References(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Defaultcolumnconstraint_For(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalforeignkey and Referencedcolumns each pair a long suffixed form with a bare one.
    ''' Constraintcolumnlist has _Comma and bare, and Constraintcolumn stands alone.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalforeignkey(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Referencedcolumns_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Referencedcolumns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumnlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumnlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Constraintcolumn(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Altertableallconstraintsstm has a single member whose suffix ends _Constraint_All.
    ''' Checkornocheck has _Check and _Nocheck, and Withcheckornocheck has _With_Check,
    ''' _With_Nocheck and bare.
    ''' </summary>
    Protected MustOverride Function CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Checkornocheck_Check(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Checkornocheck_Nocheck(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withcheckornocheck_With_Check(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withcheckornocheck_With_Nocheck(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withcheckornocheck(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Ondelete pairs _On_Delete with a bare form. Ondeleteoption has four suffixed members,
    ''' _Cascade, _Set_Null, _Set_Default and _Noaction, and no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ondelete_On_Delete(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ondelete(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Cascade(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Set_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Set_Default(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ondeleteoption_Noaction(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Altertablestm_Alter_Table is single. Tablealteration has six suffixed members, _Add,
    ''' _Alter_Column, _Drop_Column, _Drop_Constraint, _Drop_Index and _Lparen_Rparen, with no bare
    ''' form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Altertablestm_Alter_Table(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Add(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Alter_Column(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Drop_Column(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Drop_Constraint(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Drop_Index(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Tablealteration_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Ifnotexistsorreplace has _If_Not_Exists, _Or_Replace and bare. Username_Identifier and the
    ''' two Createschemastm members follow; one Createschemastm suffix adds _Authorization.
    ''' </summary>
    Protected MustOverride Function CreateRule_Ifnotexistsorreplace_If_Not_Exists(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexistsorreplace_Or_Replace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Ifnotexistsorreplace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Username_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createschemastm_Create_Schema(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createschemastm_Create_Schema_Authorization(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Schemaname_Identifier and Dropschemastm_Drop_Schema are single members. Executedynamicstm
    ''' and Executedynamicsqlstm differ only by sql inside the prefix, and each has one suffixed
    ''' member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Schemaname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropschemastm_Drop_Schema(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executedynamicstm_Execute_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Executedynamicsqlstm_Execute_Dynamic(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Printstm_Print stands alone. Assertstm has _Assert_Else and _Assert, and Assertelse runs
    ''' bare, 2 and 3.
    ''' </summary>
    Protected MustOverride Function CreateRule_Printstm_Print(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertstm_Assert_Else(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertstm_Assert(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertelse(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertelse2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertelse3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Assertsnowflake_Snowflake is single. Assertcondition comes as bare and 2, and
    ''' Assertpredicate and Assertexists_That_Exists follow as single members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Assertsnowflake_Snowflake(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertcondition(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertcondition2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertpredicate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Assertexists_That_Exists(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Allrows pairs _All_Rows with a bare form. It is separate from Framing_All_Rows above, which
    ''' has the same suffix on a different prefix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Allrows_All_Rows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Allrows(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionalindexname comes as bare and 2, and Indexname_Identifier follows.
    ''' Dropindexstm_Drop_Index_On and Createindexstm_Create_Index_On_Lparen_Rparen are single
    ''' members.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionalindexname(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalindexname2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Indexname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropindexstm_Drop_Index_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Unique pairs _Unique with a bare form, a different prefix from Uniquetype_Unique above.
    ''' Orreplace has _Or_Replace, _Or_Alter and bare.
    ''' </summary>
    Protected MustOverride Function CreateRule_Unique_Unique(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Unique(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orreplace_Or_Replace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orreplace_Or_Alter(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Orreplace(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Includeindexcolumns and Partialindex each pair a suffixed member with a bare one.
    ''' Dbname_Identifier stands alone, separate from Databasename_Identifier earlier.
    ''' </summary>
    Protected MustOverride Function CreateRule_Includeindexcolumns_Include_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Includeindexcolumns(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Partialindex_Where(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Partialindex(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dbname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Createdatabasestm, Dropdatabasestm and Alterdatabasestm each have one suffixed member.
    ''' Databasealteration has a bare and a _Set_Semi form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Createdatabasestm_Create_Database(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropdatabasestm_Drop_Database(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Alterdatabasestm_Alter_Database(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Databasealteration(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Databasealteration_Set_Semi(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Databaseparameter_Identifier is single. Databaseparametervalue has _On, _Off and bare, the
    ''' same suffix words as Onoff_On and Onoff_Off on a different prefix.
    ''' </summary>
    Protected MustOverride Function CreateRule_Databaseparameter_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparametervalue_On(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparametervalue_Off(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Databaseparametervalue(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Alterdatabasetermination pairs _With with a bare form. Termination has _No_wait and
    ''' _Rollback_Immediate and no bare form, and _Rollback_Immediate is unrelated to
    ''' Rollbackstm_Rollback.
    ''' </summary>
    Protected MustOverride Function CreateRule_Alterdatabasetermination_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Alterdatabasetermination(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Termination_No_wait(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Termination_Rollback_Immediate(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Usedatabasestm_Use, Killstm_Kill, Createlinkedserverstm and Updatestatisticsstm are single
    ''' members. The linked-server suffix carries With, Lparen and Rparen after Create_Linkedserver.
    ''' </summary>
    Protected MustOverride Function CreateRule_Usedatabasestm_Use(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Killstm_Kill(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Updatestatisticsstm_Updatestatistics(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Indexlist has _Comma and bare, Optionalindexlist has _Lparen_Rparen and bare, and
    ''' Fullscanoption has _Withfullscan and bare. That is six overrides for this stretch.
    ''' </summary>
    Protected MustOverride Function CreateRule_Indexlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Indexlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalindexlist_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalindexlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fullscanoption_Withfullscan(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Fullscanoption(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Login_Identifier and Role_Identifier are single members. Createloginstm_Create_Login_With
    ''' and Createuserstm_Create_User follow, one member each.
    ''' </summary>
    Protected MustOverride Function CreateRule_Login_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Role_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createloginstm_Create_Login_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Createuserstm_Create_User(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Userlogin has _Without_Login, _For_Login and _With and no bare form. Asuserrole pairs _As
    ''' with a bare form, again separate from the As family above.
    ''' </summary>
    Protected MustOverride Function CreateRule_Userlogin_Without_Login(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Userlogin_For_Login(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Userlogin_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Asuserrole_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Asuserrole(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Alteruserstm, Dropuserstm, Droploginstm and Alterrolestm each have one suffixed member. The
    ''' alter role suffix runs _Alter_Role_Add_Member.
    ''' </summary>
    Protected MustOverride Function CreateRule_Alteruserstm_Alter_User_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dropuserstm_Drop_User(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Droploginstm_Drop_Login(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Alterrolestm_Alter_Role_Add_Member(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Line runs bare through Line4. Propertynameequal_Set_property_name_equal follows with an
    ''' underscore-heavy suffix that must be reproduced exactly, lower-case parts included, although
    ''' VB itself ignores case.
    ''' </summary>
    Protected MustOverride Function CreateRule_Line(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Line2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Line3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Line4(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Propertynameequal_Set_property_name_equal(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Lineliteral, Objectlinelist, Objectline and Optionalstring each come as bare and 2, eight
    ''' overrides with the shared signature.
    ''' </summary>
    Protected MustOverride Function CreateRule_Lineliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Lineliteral2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectlinelist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectlinelist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectline(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Objectline2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalstring(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionalstring2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Workflow_Lparen_Rparen is spelled Workflow, while the Worflowname and Worflowtype prefixes
    ''' that follow are spelled Worflow. A search for one spelling misses the other, and overrides
    ''' must use each as written.
    ''' </summary>
    Protected MustOverride Function CreateRule_Workflow_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Worflowname(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Worflowname2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Worflowtype has _Workflow, _Parallel and _Async and no bare form. Workflowitem has five
    ''' members: bare, _Procedure, 2, 3 and _Bulk.
    ''' </summary>
    Protected MustOverride Function CreateRule_Worflowtype_Workflow(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Worflowtype_Parallel(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Worflowtype_Async(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitem(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitem_Procedure(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitem2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitem3(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitem_Bulk(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Workflowexecparams pairs _Lparen_Rparen with a bare form, and Workflowitemlist has _Comma
    ''' and bare. Csv_Csv_As stands alone.
    ''' </summary>
    Protected MustOverride Function CreateRule_Workflowexecparams_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowexecparams(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitemlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Workflowitemlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Csv_Csv_As(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Withoptionsoptional comes as bare and 2. Withoptions has _With and _With_Lparen_Rparen and
    ''' no bare form.
    ''' </summary>
    Protected MustOverride Function CreateRule_Withoptionsoptional(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptionsoptional2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptions_With(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Withoptions_With_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Optionname has _Identifier and _Separator and no bare form. Parameteroption pairs a bare
    ''' member with _Eq, and Parameteroptionlist has _Comma and bare.
    ''' </summary>
    Protected MustOverride Function CreateRule_Optionname_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Optionname_Separator(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroption(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroption_Eq(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroptionlist_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Parameteroptionlist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Export_Export and Exportexcel_Excel are single members. Dataset has _Comma and bare,
    ''' Datasettable_Lparen_Rparen is single, and Run_Run and Cmd_Cmd stand alone.
    ''' </summary>
    Protected MustOverride Function CreateRule_Export_Export(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Exportexcel_Excel(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dataset_Comma(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Dataset(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Datasettable_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Run_Run(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmd_Cmd(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Cmdliteral has seven members: _Integerliteral, _Hexliteral, _Realliteral, bare,
    ''' _Booleanliteral, _Null and _Identifier. Compared with the Literal family near the top, it
    ''' lacks the date, file-content, select-all and undefined forms and adds _Identifier, so the
    ''' two sets do not line up one to one.
    ''' </summary>
    Protected MustOverride Function CreateRule_Cmdliteral_Integerliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Hexliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Realliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Booleanliteral(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Null(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliteral_Identifier(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Cmdliterallist comes as bare and 2. Info_Info, the Elementproperties pair (suffixed and
    ''' bare) and the Elements pair follow.
    ''' </summary>
    Protected MustOverride Function CreateRule_Cmdliterallist(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Cmdliterallist2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Info_Info(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Elementproperties_Lparen_Rparen(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Elementproperties(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Elements(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Elements2(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    ''' <summary>
    ''' Element is single and is a different prefix from Elements above. Collection_Collection
    ''' closes the list, and like every member here it must be overridden by any concrete subclass
    ''' before that subclass can be created.
    ''' </summary>
    Protected MustOverride Function CreateRule_Element(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
    Protected MustOverride Function CreateRule_Collection_Collection(ByVal Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
End Class
