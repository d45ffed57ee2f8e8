' Builds one object per grammar reduction from the inherited parser. It reads the reduction's rule
' index and passes that reduction's tokens, together with a caller-supplied config, to exactly one
' builder method. CreateNewObject is the single entry point, and its contiguous case values 0
' through 1027 each name one builder. No state is kept between calls, and config goes through
' unchanged, so every builder sees the same object the caller passed in. Builders are chosen by
' number alone, so the case values must stay in step with the rule numbering of the grammar the
' parser runs.
Imports Sydadex.Sql.GoldParser

Partial Friend MustInherit Class TemplateParser
    Inherits Sydadex.Sql.GoldParser.Parser

    ''' <summary>
    ''' Called once for each reduction, and returns whatever the selected builder returns, typed as
    ''' Object, so the caller has to cast the result to the type that builder produces. If
    ''' TheReduction is Nothing, or its Rule is Nothing, member access in the Select Case raises
    ''' NullReferenceException. Any exception a builder throws passes out of this function
    ''' unchanged, and no partial result is returned.
    ''' </summary>
    Protected Function CreateNewObject(ByVal TheReduction As Reduction, config As Config) As Object
        ' Starts as Nothing because the Select below has no Case Else. A rule index outside 0 to
        ' 1027 therefore matches no case, and the function returns Nothing instead of throwing. A
        ' caller cannot tell that outcome apart from a builder that itself returned Nothing.
        Dim NewObject As Object = Nothing

        ' With evaluates TheReduction once, so every .Rule and .Tokens below reads that same
        ' reduction. The tokens are read only inside the case that matches, so only one builder
        ' ever touches them.
        With TheReduction
            ' Dispatch is by number only. A builder receives the tokens and the config but not the
            ' reduction, so it knows which rule it serves only because this table called it. VB
            ' Select Case never falls through, so exactly one builder runs for a matched index.
            ' For example, a reduction whose Rule.Index is 6 runs case 6 alone, and that builder's
            ' result is what the function returns.
            Select Case .Rule.Index
                ' Cases 0 to 3 route to the four Inicio builders. The table's numbering begins
                ' here at 0 and then rises by one per case all the way to 1027, with no gaps, so
                ' an index maps to its case by value alone.
                Case 0
                    NewObject = CreateRule_Inicio(.Tokens, config)
                Case 1
                    NewObject = CreateRule_Inicio_Sydadex_deserialize(.Tokens, config)
                Case 2
                    NewObject = CreateRule_Inicio_Sydadex_deserialize_into(.Tokens, config)
                Case 3
                    NewObject = CreateRule_Inicio_Sydadex_clean_code(.Tokens, config)
                Case 4
                    ' Cases 4 to 7 send the Programa and Sqlstms reductions to two pairs of
                    ' separate methods at adjacent indices. If two indices ever had to produce the
                    ' same kind of object, that would have to happen inside the two builders,
                    ' because this table gives every index its own call.
                    NewObject = CreateRule_Programa(.Tokens, config)
                Case 5
                    NewObject = CreateRule_Programa2(.Tokens, config)
                Case 6
                    NewObject = CreateRule_Sqlstms(.Tokens, config)
                Case 7
                    NewObject = CreateRule_Sqlstms2(.Tokens, config)
                Case 8
                    NewObject = CreateRule_Object_Lparen_Rparen(.Tokens, config)
                Case 9
                    NewObject = CreateRule_Object(.Tokens, config)
                Case 10
                    NewObject = CreateRule_Deserializable(.Tokens, config)
                Case 11
                    NewObject = CreateRule_Deserializable2(.Tokens, config)
                Case 12
                    NewObject = CreateRule_Stringvalue_Stringliteral(.Tokens, config)
                Case 13
                    NewObject = CreateRule_Stringvalue_Textliteral(.Tokens, config)
                Case 14
                    NewObject = CreateRule_Textliteralvalue_Textliteral(.Tokens, config)
                Case 15
                    NewObject = CreateRule_Stringlist_Comma(.Tokens, config)
                Case 16
                    NewObject = CreateRule_Stringlist(.Tokens, config)
                Case 17
                    ' Cases 17 to 27 choose among the Literal builders. Index 20 goes to
                    ' CreateRule_Literal and index 27 to CreateRule_Literal2, which are distinct
                    ' methods, so editing one leaves the other's output untouched.
                    NewObject = CreateRule_Literal_Integerliteral(.Tokens, config)
                Case 18
                    NewObject = CreateRule_Literal_Hexliteral(.Tokens, config)
                Case 19
                    NewObject = CreateRule_Literal_Realliteral(.Tokens, config)
                Case 20
                    NewObject = CreateRule_Literal(.Tokens, config)
                Case 21
                    NewObject = CreateRule_Literal_Dateliteral(.Tokens, config)
                Case 22
                    NewObject = CreateRule_Literal_Booleanliteral(.Tokens, config)
                Case 23
                    NewObject = CreateRule_Literal_File_content(.Tokens, config)
                Case 24
                    NewObject = CreateRule_Literal_Null(.Tokens, config)
                Case 25
                    NewObject = CreateRule_Literal_Select_all(.Tokens, config)
                Case 26
                    NewObject = CreateRule_Literal_Undefined(.Tokens, config)
                Case 27
                    NewObject = CreateRule_Literal2(.Tokens, config)
                Case 28
                    ' Cases 28 and 29 sit right after the Literal run. If one rule were added to
                    ' the grammar before them, these would have to become 29 and 30, and every
                    ' later case value would shift by one as well.
                    NewObject = CreateRule_Negativeliteral_Minus_Integerliteral(.Tokens, config)
                Case 29
                    NewObject = CreateRule_Negativeliteral_Minus_Realliteral(.Tokens, config)
                Case 30
                    NewObject = CreateRule_Expressionliteral(.Tokens, config)
                Case 31
                    NewObject = CreateRule_Expressionliteral2(.Tokens, config)
                Case 32
                    NewObject = CreateRule_Expressionliteral_Plus(.Tokens, config)
                Case 33
                    NewObject = CreateRule_Expressionliteral3(.Tokens, config)
                Case 34
                    NewObject = CreateRule_Expressionliteraldefinition_Expression_Lparen_Rparen(.Tokens, config)
                Case 35
                    NewObject = CreateRule_Expressiondefinition(.Tokens, config)
                Case 36
                    NewObject = CreateRule_Expressiondefinition2(.Tokens, config)
                Case 37
                    NewObject = CreateRule_Expressionlistvalue_Expression_list_Lparen_Rparen(.Tokens, config)
                Case 38
                    NewObject = CreateRule_Expressionlistvalue_Lbrace_Rbrace(.Tokens, config)
                Case 39
                    NewObject = CreateRule_Value_Lparen_Rparen(.Tokens, config)
                Case 40
                    NewObject = CreateRule_Value_Lparen_Rparen2(.Tokens, config)
                Case 41
                    NewObject = CreateRule_Value(.Tokens, config)
                Case 42
                    NewObject = CreateRule_Value2(.Tokens, config)
                Case 43
                    NewObject = CreateRule_Value3(.Tokens, config)
                Case 44
                    NewObject = CreateRule_Value4(.Tokens, config)
                Case 45
                    NewObject = CreateRule_Specialvalue(.Tokens, config)
                Case 46
                    NewObject = CreateRule_Specialvalue2(.Tokens, config)
                Case 47
                    NewObject = CreateRule_Specialvalue3(.Tokens, config)
                Case 48
                    NewObject = CreateRule_Specialvalue4(.Tokens, config)
                Case 49
                    NewObject = CreateRule_Objectliteral(.Tokens, config)
                Case 50
                    NewObject = CreateRule_Objectliteral_Object_type(.Tokens, config)
                Case 51
                    NewObject = CreateRule_Objectliteral_Directory(.Tokens, config)
                Case 52
                    NewObject = CreateRule_Objectliteral_Parameter_list_Lparen_Rparen(.Tokens, config)
                Case 53
                    NewObject = CreateRule_Objectliteral_Where_Lparen_Rparen(.Tokens, config)
                Case 54
                    NewObject = CreateRule_Objectliteral2(.Tokens, config)
                Case 55
                    NewObject = CreateRule_Objectliteral3(.Tokens, config)
                Case 56
                    NewObject = CreateRule_Objectliteral4(.Tokens, config)
                Case 57
                    NewObject = CreateRule_Genericliteral(.Tokens, config)
                Case 58
                    NewObject = CreateRule_Genericliteral2(.Tokens, config)
                Case 59
                    NewObject = CreateRule_Listvalue_Lparen_Rparen(.Tokens, config)
                Case 60
                    NewObject = CreateRule_Emptyablelist(.Tokens, config)
                Case 61
                    NewObject = CreateRule_Emptyablelist2(.Tokens, config)
                Case 62
                    ' Cases 62 to 66 cover Objecttype and the three Reservedtypes builders. Like
                    ' every case here, each receives the reduction's tokens and not the reduction
                    ' itself, so a builder that needs the rule's identity must be the one
                    ' registered for that index.
                    NewObject = CreateRule_Objecttype_Identifier(.Tokens, config)
                Case 63
                    NewObject = CreateRule_Objecttype(.Tokens, config)
                Case 64
                    NewObject = CreateRule_Reservedtypes_Snowflake(.Tokens, config)
                Case 65
                    NewObject = CreateRule_Reservedtypes_Database(.Tokens, config)
                Case 66
                    NewObject = CreateRule_Reservedtypes_Table(.Tokens, config)
                Case 67
                    NewObject = CreateRule_List(.Tokens, config)
                Case 68
                    NewObject = CreateRule_List2(.Tokens, config)
                Case 69
                    NewObject = CreateRule_List3(.Tokens, config)
                Case 70
                    NewObject = CreateRule_Literallist_Comma(.Tokens, config)
                Case 71
                    NewObject = CreateRule_Literallist(.Tokens, config)
                Case 72
                    NewObject = CreateRule_Propertyname_Identifier(.Tokens, config)
                Case 73
                    NewObject = CreateRule_Propertyname(.Tokens, config)
                Case 74
                    NewObject = CreateRule_Reservedword_To(.Tokens, config)
                Case 75
                    NewObject = CreateRule_Propertyassigment_Eq(.Tokens, config)
                Case 76
                    NewObject = CreateRule_Propertyvalue(.Tokens, config)
                Case 77
                    NewObject = CreateRule_Propertyvalue2(.Tokens, config)
                Case 78
                    NewObject = CreateRule_Assigment(.Tokens, config)
                Case 79
                    NewObject = CreateRule_Assigment2(.Tokens, config)
                Case 80
                    NewObject = CreateRule_Assigmentlist_Comma(.Tokens, config)
                Case 81
                    NewObject = CreateRule_Assigmentlist(.Tokens, config)
                Case 82
                    NewObject = CreateRule_Optionalassigmentlist(.Tokens, config)
                Case 83
                    NewObject = CreateRule_Optionalassigmentlist2(.Tokens, config)
                Case 84
                    NewObject = CreateRule_Dictionary_Dictionary_Lparen_Rparen(.Tokens, config)
                Case 85
                    NewObject = CreateRule_Variableassignmentlist_Comma(.Tokens, config)
                Case 86
                    NewObject = CreateRule_Variableassignmentlist(.Tokens, config)
                Case 87
                    NewObject = CreateRule_Variableassignment_Eq(.Tokens, config)
                Case 88
                    NewObject = CreateRule_Expressionorrows(.Tokens, config)
                Case 89
                    NewObject = CreateRule_Expressionorrows2(.Tokens, config)
                Case 90
                    NewObject = CreateRule_Filelocation_Uri(.Tokens, config)
                Case 91
                    NewObject = CreateRule_Filelocation_File(.Tokens, config)
                Case 92
                    NewObject = CreateRule_Filelocationorstring(.Tokens, config)
                Case 93
                    NewObject = CreateRule_Filelocationorstring2(.Tokens, config)
                Case 94
                    NewObject = CreateRule_Typename_Identifier(.Tokens, config)
                Case 95
                    NewObject = CreateRule_Type(.Tokens, config)
                Case 96
                    NewObject = CreateRule_Type_Lparen_Integerliteral_Rparen(.Tokens, config)
                Case 97
                    NewObject = CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(.Tokens, config)
                Case 98
                    NewObject = CreateRule_Type_Lparenmaxrparen(.Tokens, config)
                Case 99
                    NewObject = CreateRule_Type2(.Tokens, config)
                Case 100
                    NewObject = CreateRule_Optionalarray_Array(.Tokens, config)
                Case 101
                    NewObject = CreateRule_Optionalarray(.Tokens, config)
                Case 102
                    ' Cases 102 to 119 are the statement-level builders: one Taggedsqlstm, eleven
                    ' Sqlstm variants at 103 through 113, five Actionstm variants and
                    ' Declareobject_Exclam. That is 18 consecutive indices, each with its own
                    ' method.
                    NewObject = CreateRule_Taggedsqlstm(.Tokens, config)
                Case 103
                    NewObject = CreateRule_Sqlstm(.Tokens, config)
                Case 104
                    NewObject = CreateRule_Sqlstm2(.Tokens, config)
                Case 105
                    NewObject = CreateRule_Sqlstm3(.Tokens, config)
                Case 106
                    NewObject = CreateRule_Sqlstm4(.Tokens, config)
                Case 107
                    NewObject = CreateRule_Sqlstm5(.Tokens, config)
                Case 108
                    NewObject = CreateRule_Sqlstm6(.Tokens, config)
                Case 109
                    NewObject = CreateRule_Sqlstm7(.Tokens, config)
                Case 110
                    NewObject = CreateRule_Sqlstm8(.Tokens, config)
                Case 111
                    NewObject = CreateRule_Sqlstm9(.Tokens, config)
                Case 112
                    NewObject = CreateRule_Sqlstm10(.Tokens, config)
                Case 113
                    NewObject = CreateRule_Sqlstm_Semi(.Tokens, config)
                Case 114
                    NewObject = CreateRule_Actionstm(.Tokens, config)
                Case 115
                    NewObject = CreateRule_Actionstm2(.Tokens, config)
                Case 116
                    NewObject = CreateRule_Actionstm3(.Tokens, config)
                Case 117
                    NewObject = CreateRule_Actionstm4(.Tokens, config)
                Case 118
                    NewObject = CreateRule_Actionstm5(.Tokens, config)
                Case 119
                    NewObject = CreateRule_Declareobject_Exclam(.Tokens, config)
                Case 120
                    ' Cases 120 to 142 hold three Query builders, Selectdynamic, and nineteen Dml
                    ' builders at 124 through 142. For example, index 130 reaches CreateRule_Dml7,
                    ' since 130 minus 124 gives 6, which is the seventh member counting Dml as the
                    ' first.
                    NewObject = CreateRule_Query(.Tokens, config)
                Case 121
                    NewObject = CreateRule_Query2(.Tokens, config)
                Case 122
                    NewObject = CreateRule_Query3(.Tokens, config)
                Case 123
                    NewObject = CreateRule_Selectdynamic_Selectdynamic(.Tokens, config)
                Case 124
                    NewObject = CreateRule_Dml(.Tokens, config)
                Case 125
                    NewObject = CreateRule_Dml2(.Tokens, config)
                Case 126
                    NewObject = CreateRule_Dml3(.Tokens, config)
                Case 127
                    NewObject = CreateRule_Dml4(.Tokens, config)
                Case 128
                    NewObject = CreateRule_Dml5(.Tokens, config)
                Case 129
                    NewObject = CreateRule_Dml6(.Tokens, config)
                Case 130
                    NewObject = CreateRule_Dml7(.Tokens, config)
                Case 131
                    NewObject = CreateRule_Dml8(.Tokens, config)
                Case 132
                    NewObject = CreateRule_Dml9(.Tokens, config)
                Case 133
                    NewObject = CreateRule_Dml10(.Tokens, config)
                Case 134
                    NewObject = CreateRule_Dml11(.Tokens, config)
                Case 135
                    NewObject = CreateRule_Dml12(.Tokens, config)
                Case 136
                    NewObject = CreateRule_Dml13(.Tokens, config)
                Case 137
                    NewObject = CreateRule_Dml14(.Tokens, config)
                Case 138
                    NewObject = CreateRule_Dml15(.Tokens, config)
                Case 139
                    NewObject = CreateRule_Dml16(.Tokens, config)
                Case 140
                    NewObject = CreateRule_Dml17(.Tokens, config)
                Case 141
                    NewObject = CreateRule_Dml18(.Tokens, config)
                Case 142
                    NewObject = CreateRule_Dml19(.Tokens, config)
                Case 143
                    ' Cases 143 to 153 are eleven Development builders. CreateRule_Development
                    ' sits at 143 and its numbered forms run from Development2 at 144 to
                    ' Development11 at 153, so the suffix is one more than the offset from 143.
                    NewObject = CreateRule_Development(.Tokens, config)
                Case 144
                    NewObject = CreateRule_Development2(.Tokens, config)
                Case 145
                    NewObject = CreateRule_Development3(.Tokens, config)
                Case 146
                    NewObject = CreateRule_Development4(.Tokens, config)
                Case 147
                    NewObject = CreateRule_Development5(.Tokens, config)
                Case 148
                    NewObject = CreateRule_Development6(.Tokens, config)
                Case 149
                    NewObject = CreateRule_Development7(.Tokens, config)
                Case 150
                    NewObject = CreateRule_Development8(.Tokens, config)
                Case 151
                    NewObject = CreateRule_Development9(.Tokens, config)
                Case 152
                    NewObject = CreateRule_Development10(.Tokens, config)
                Case 153
                    NewObject = CreateRule_Development11(.Tokens, config)
                Case 154
                    NewObject = CreateRule_Declarationstm(.Tokens, config)
                Case 155
                    ' Cases 155 to 171 are seventeen Ddl builders, starting with CreateRule_Ddl at
                    ' 155 and ending with CreateRule_Ddl17 at 171. Cases 172 to 183 follow with
                    ' twelve Createstm builders in the same pattern.
                    NewObject = CreateRule_Ddl(.Tokens, config)
                Case 156
                    NewObject = CreateRule_Ddl2(.Tokens, config)
                Case 157
                    NewObject = CreateRule_Ddl3(.Tokens, config)
                Case 158
                    NewObject = CreateRule_Ddl4(.Tokens, config)
                Case 159
                    NewObject = CreateRule_Ddl5(.Tokens, config)
                Case 160
                    NewObject = CreateRule_Ddl6(.Tokens, config)
                Case 161
                    NewObject = CreateRule_Ddl7(.Tokens, config)
                Case 162
                    NewObject = CreateRule_Ddl8(.Tokens, config)
                Case 163
                    NewObject = CreateRule_Ddl9(.Tokens, config)
                Case 164
                    NewObject = CreateRule_Ddl10(.Tokens, config)
                Case 165
                    NewObject = CreateRule_Ddl11(.Tokens, config)
                Case 166
                    NewObject = CreateRule_Ddl12(.Tokens, config)
                Case 167
                    NewObject = CreateRule_Ddl13(.Tokens, config)
                Case 168
                    NewObject = CreateRule_Ddl14(.Tokens, config)
                Case 169
                    NewObject = CreateRule_Ddl15(.Tokens, config)
                Case 170
                    NewObject = CreateRule_Ddl16(.Tokens, config)
                Case 171
                    NewObject = CreateRule_Ddl17(.Tokens, config)
                Case 172
                    NewObject = CreateRule_Createstm(.Tokens, config)
                Case 173
                    NewObject = CreateRule_Createstm2(.Tokens, config)
                Case 174
                    NewObject = CreateRule_Createstm3(.Tokens, config)
                Case 175
                    NewObject = CreateRule_Createstm4(.Tokens, config)
                Case 176
                    NewObject = CreateRule_Createstm5(.Tokens, config)
                Case 177
                    NewObject = CreateRule_Createstm6(.Tokens, config)
                Case 178
                    NewObject = CreateRule_Createstm7(.Tokens, config)
                Case 179
                    NewObject = CreateRule_Createstm8(.Tokens, config)
                Case 180
                    NewObject = CreateRule_Createstm9(.Tokens, config)
                Case 181
                    NewObject = CreateRule_Createstm10(.Tokens, config)
                Case 182
                    NewObject = CreateRule_Createstm11(.Tokens, config)
                Case 183
                    NewObject = CreateRule_Createstm12(.Tokens, config)
                Case 184
                    ' Cases 184 to 186 choose among three Dmlorddl builders. Case 187 begins the
                    ' builders for individual statement kinds such as Freesqlstm_Sql and the Begin
                    ' and try/catch forms.
                    NewObject = CreateRule_Dmlorddl(.Tokens, config)
                Case 185
                    NewObject = CreateRule_Dmlorddl2(.Tokens, config)
                Case 186
                    NewObject = CreateRule_Dmlorddl3(.Tokens, config)
                Case 187
                    NewObject = CreateRule_Freesqlstm_Sql(.Tokens, config)
                Case 188
                    NewObject = CreateRule_Beginstm_Begin_End(.Tokens, config)
                Case 189
                    NewObject = CreateRule_Begintrystm_Begin_Try_End(.Tokens, config)
                Case 190
                    NewObject = CreateRule_Optionalcatch_Begincatch_End(.Tokens, config)
                Case 191
                    NewObject = CreateRule_Optionalcatch(.Tokens, config)
                Case 192
                    NewObject = CreateRule_Try_Try(.Tokens, config)
                Case 193
                    NewObject = CreateRule_Try(.Tokens, config)
                Case 194
                    NewObject = CreateRule_Catch_Catch(.Tokens, config)
                Case 195
                    NewObject = CreateRule_Catch(.Tokens, config)
                Case 196
                    ' Cases 196 to 205 cover starting, committing and rolling back transactions,
                    ' plus the throw and raise forms. Two different starting rules, 196 and 197,
                    ' have separate builders, so any shared handling would have to sit inside
                    ' those methods.
                    NewObject = CreateRule_Starttransactionstm_Start_Transaction(.Tokens, config)
                Case 197
                    NewObject = CreateRule_Starttransactionstm_Begin_Transaction(.Tokens, config)
                Case 198
                    NewObject = CreateRule_Commitstm_Commit(.Tokens, config)
                Case 199
                    NewObject = CreateRule_Rollbackstm_Rollback(.Tokens, config)
                Case 200
                    NewObject = CreateRule_Transaction_Transaction(.Tokens, config)
                Case 201
                    NewObject = CreateRule_Transaction(.Tokens, config)
                Case 202
                    NewObject = CreateRule_Throwstm_Throw(.Tokens, config)
                Case 203
                    NewObject = CreateRule_Raisestm_Raiserror_Lparen_Rparen(.Tokens, config)
                Case 204
                    NewObject = CreateRule_Throwargument(.Tokens, config)
                Case 205
                    NewObject = CreateRule_Throwargument2(.Tokens, config)
                Case 206
                    ' Cases 206 to 209 handle the union rules. The Union_All builder at 208 and
                    ' the Union builder at 209 are different methods, so the two forms can produce
                    ' different objects.
                    NewObject = CreateRule_Unionstm(.Tokens, config)
                Case 207
                    NewObject = CreateRule_Unionstm2(.Tokens, config)
                Case 208
                    NewObject = CreateRule_Union_Union_All(.Tokens, config)
                Case 209
                    NewObject = CreateRule_Union_Union(.Tokens, config)
                Case 210
                    ' Cases 210 to 215 form a run of six Selectstm builders, followed by the
                    ' From-clause and Optionaldatabasename builders through 222. If the grammar
                    ' renumbered these rules, for example by inserting one before 210, then case
                    ' 210 would have to become 211, along with every case after it.
                    NewObject = CreateRule_Selectstm_Select(.Tokens, config)
                Case 211
                    NewObject = CreateRule_Selectstm_Select_Semi(.Tokens, config)
                Case 212
                    NewObject = CreateRule_Selectstm(.Tokens, config)
                Case 213
                    NewObject = CreateRule_Selectstm_Select2(.Tokens, config)
                Case 214
                    NewObject = CreateRule_Selectstm_Select_Where(.Tokens, config)
                Case 215
                    NewObject = CreateRule_Selectstm_Select3(.Tokens, config)
                Case 216
                    NewObject = CreateRule_Fromclause_From_Database(.Tokens, config)
                Case 217
                    NewObject = CreateRule_Fromclause_From_Schema(.Tokens, config)
                Case 218
                    NewObject = CreateRule_Fromclause_From(.Tokens, config)
                Case 219
                    NewObject = CreateRule_Fromclause_From2(.Tokens, config)
                Case 220
                    NewObject = CreateRule_Optionaldatabasename(.Tokens, config)
                Case 221
                    NewObject = CreateRule_Optionaldatabasename2(.Tokens, config)
                Case 222
                    NewObject = CreateRule_Optionaldatabasename3(.Tokens, config)
                Case 223
                    ' Cases 223 to 247 cover the Customselect, Columns, Tag and column-list
                    ' builders. Cases 238 to 242 are five Column variants, each dispatched
                    ' separately even though several share a name prefix.
                    NewObject = CreateRule_Customselect(.Tokens, config)
                Case 224
                    NewObject = CreateRule_Customselect2(.Tokens, config)
                Case 225
                    NewObject = CreateRule_Customselect3(.Tokens, config)
                Case 226
                    NewObject = CreateRule_Customselect4(.Tokens, config)
                Case 227
                    NewObject = CreateRule_Customselect5(.Tokens, config)
                Case 228
                    NewObject = CreateRule_Columns(.Tokens, config)
                Case 229
                    NewObject = CreateRule_Tag_Ltlt_Gtgt(.Tokens, config)
                Case 230
                    NewObject = CreateRule_Tag(.Tokens, config)
                Case 231
                    NewObject = CreateRule_Columnnamelist_Comma(.Tokens, config)
                Case 232
                    NewObject = CreateRule_Columnnamelist(.Tokens, config)
                Case 233
                    NewObject = CreateRule_Columnname_Identifier(.Tokens, config)
                Case 234
                    NewObject = CreateRule_Columnlist_Comma(.Tokens, config)
                Case 235
                    NewObject = CreateRule_Columnlist(.Tokens, config)
                Case 236
                    NewObject = CreateRule_Columnalias(.Tokens, config)
                Case 237
                    NewObject = CreateRule_Columnalias2(.Tokens, config)
                Case 238
                    NewObject = CreateRule_Column(.Tokens, config)
                Case 239
                    NewObject = CreateRule_Column_Calculate(.Tokens, config)
                Case 240
                    NewObject = CreateRule_Column_Computed(.Tokens, config)
                Case 241
                    NewObject = CreateRule_Column_Eq(.Tokens, config)
                Case 242
                    NewObject = CreateRule_Column2(.Tokens, config)
                Case 243
                    NewObject = CreateRule_Simplecolumn(.Tokens, config)
                Case 244
                    NewObject = CreateRule_Simplecolumnproperties(.Tokens, config)
                Case 245
                    NewObject = CreateRule_Simplecolumnlist_Comma(.Tokens, config)
                Case 246
                    NewObject = CreateRule_Simplecolumnlist(.Tokens, config)
                Case 247
                    NewObject = CreateRule_Columnproperties(.Tokens, config)
                Case 248
                    ' Cases 248 to 267 route the Bundle, Bundletype, Nomerge, Nogroup,
                    ' Defaultcombinevalue, column-assignment and Restriction builders. Most of
                    ' these come as a keyword form paired with an unsuffixed form, for example 255
                    ' and 256 against 257.
                    NewObject = CreateRule_Bundle_Bundle(.Tokens, config)
                Case 249
                    NewObject = CreateRule_Bundle(.Tokens, config)
                Case 250
                    NewObject = CreateRule_Bundletype_None(.Tokens, config)
                Case 251
                    NewObject = CreateRule_Bundletype_Remove(.Tokens, config)
                Case 252
                    NewObject = CreateRule_Bundletype_Function_Identifier(.Tokens, config)
                Case 253
                    NewObject = CreateRule_Bundletype_Calculate(.Tokens, config)
                Case 254
                    NewObject = CreateRule_Bundletype(.Tokens, config)
                Case 255
                    NewObject = CreateRule_Nomerge_No_merge(.Tokens, config)
                Case 256
                    NewObject = CreateRule_Nomerge_Nominusmerge(.Tokens, config)
                Case 257
                    NewObject = CreateRule_Nomerge(.Tokens, config)
                Case 258
                    NewObject = CreateRule_Nogroup_No_group(.Tokens, config)
                Case 259
                    NewObject = CreateRule_Nogroup(.Tokens, config)
                Case 260
                    NewObject = CreateRule_Defaultcombinevalue_Defaultminusvalue(.Tokens, config)
                Case 261
                    NewObject = CreateRule_Defaultcombinevalue(.Tokens, config)
                Case 262
                    NewObject = CreateRule_Columnassigmentlist_Comma(.Tokens, config)
                Case 263
                    NewObject = CreateRule_Columnassigmentlist(.Tokens, config)
                Case 264
                    NewObject = CreateRule_Columnassigment_Eq(.Tokens, config)
                Case 265
                    NewObject = CreateRule_Restriction_All(.Tokens, config)
                Case 266
                    NewObject = CreateRule_Restriction_Distinct(.Tokens, config)
                Case 267
                    NewObject = CreateRule_Restriction(.Tokens, config)
                Case 268
                    ' Cases 268 to 283 cover Top and its arguments, the Rown, Skipn and Topn
                    ' forms, and the Duplicates, Only, Percent and Topover builders. Five
                    ' Topargument variants sit at 270 through 274.
                    NewObject = CreateRule_Top(.Tokens, config)
                Case 269
                    NewObject = CreateRule_Top2(.Tokens, config)
                Case 270
                    NewObject = CreateRule_Topargument(.Tokens, config)
                Case 271
                    NewObject = CreateRule_Topargument2(.Tokens, config)
                Case 272
                    NewObject = CreateRule_Topargument3(.Tokens, config)
                Case 273
                    NewObject = CreateRule_Topargument4(.Tokens, config)
                Case 274
                    NewObject = CreateRule_Topargument5(.Tokens, config)
                Case 275
                    NewObject = CreateRule_Rown_Row_Integerliteral(.Tokens, config)
                Case 276
                    NewObject = CreateRule_Skipn_Skip_Integerliteral(.Tokens, config)
                Case 277
                    NewObject = CreateRule_Topn_Top_Integerliteral(.Tokens, config)
                Case 278
                    NewObject = CreateRule_Duplicates_Duplicates(.Tokens, config)
                Case 279
                    NewObject = CreateRule_Only_Only(.Tokens, config)
                Case 280
                    NewObject = CreateRule_Only(.Tokens, config)
                Case 281
                    NewObject = CreateRule_Percent_Percent(.Tokens, config)
                Case 282
                    NewObject = CreateRule_Percent(.Tokens, config)
                Case 283
                    NewObject = CreateRule_Topover(.Tokens, config)
                Case 284
                    ' Cases 284 to 298 route the Comparestm, Combinestm and combine-option
                    ' builders. Four join-type options for combine sit at 292 to 295, then three
                    ' Rows forms at 296 to 298.
                    NewObject = CreateRule_Comparestm_Compare(.Tokens, config)
                Case 285
                    NewObject = CreateRule_Combinestm_Combine(.Tokens, config)
                Case 286
                    NewObject = CreateRule_Combineby_By(.Tokens, config)
                Case 287
                    NewObject = CreateRule_Combineby(.Tokens, config)
                Case 288
                    NewObject = CreateRule_Calculatecombine_Calculate(.Tokens, config)
                Case 289
                    NewObject = CreateRule_Calculatecombine(.Tokens, config)
                Case 290
                    NewObject = CreateRule_Combineoptions_With(.Tokens, config)
                Case 291
                    NewObject = CreateRule_Combineoptions(.Tokens, config)
                Case 292
                    NewObject = CreateRule_Combineoptionjointype_Left_Join(.Tokens, config)
                Case 293
                    NewObject = CreateRule_Combineoptionjointype_Full_Join(.Tokens, config)
                Case 294
                    NewObject = CreateRule_Combineoptionjointype_Inner_Join(.Tokens, config)
                Case 295
                    NewObject = CreateRule_Combineoptionjointype_Union_All(.Tokens, config)
                Case 296
                    NewObject = CreateRule_Rows_Rows_Lparen_Rparen(.Tokens, config)
                Case 297
                    NewObject = CreateRule_Rows_Column(.Tokens, config)
                Case 298
                    NewObject = CreateRule_Rows_Row(.Tokens, config)
                Case 299
                    ' Cases 299 to 324 cover cell and row lists, the Selectintegers, Selectfile
                    ' and Selectinformation forms, four Informationtype builders at 316 to 319,
                    ' file identifiers and Selectdifferences.
                    NewObject = CreateRule_Celllist_Comma(.Tokens, config)
                Case 300
                    NewObject = CreateRule_Celllist(.Tokens, config)
                Case 301
                    NewObject = CreateRule_Row_Lparen_Rparen(.Tokens, config)
                Case 302
                    NewObject = CreateRule_Rowlist(.Tokens, config)
                Case 303
                    NewObject = CreateRule_Rowlist2(.Tokens, config)
                Case 304
                    NewObject = CreateRule_Optionalcomma_Comma(.Tokens, config)
                Case 305
                    NewObject = CreateRule_Optionalcomma(.Tokens, config)
                Case 306
                    NewObject = CreateRule_Cell(.Tokens, config)
                Case 307
                    NewObject = CreateRule_Cell_Eq(.Tokens, config)
                Case 308
                    NewObject = CreateRule_Cell2(.Tokens, config)
                Case 309
                    NewObject = CreateRule_Selectintegers_Integers_Between_And(.Tokens, config)
                Case 310
                    NewObject = CreateRule_Selectfile_File(.Tokens, config)
                Case 311
                    NewObject = CreateRule_Withcolumnnames_With_Column_Names(.Tokens, config)
                Case 312
                    NewObject = CreateRule_Withcolumnnames(.Tokens, config)
                Case 313
                    NewObject = CreateRule_Separator_Separator(.Tokens, config)
                Case 314
                    NewObject = CreateRule_Separator(.Tokens, config)
                Case 315
                    NewObject = CreateRule_Selectinformation_Information_In(.Tokens, config)
                Case 316
                    NewObject = CreateRule_Informationtype_Tables(.Tokens, config)
                Case 317
                    NewObject = CreateRule_Informationtype_Columns(.Tokens, config)
                Case 318
                    NewObject = CreateRule_Informationtype_Routines(.Tokens, config)
                Case 319
                    NewObject = CreateRule_Informationtype_Statements(.Tokens, config)
                Case 320
                    NewObject = CreateRule_File(.Tokens, config)
                Case 321
                    NewObject = CreateRule_Fileid_File(.Tokens, config)
                Case 322
                    NewObject = CreateRule_Selectdifferences_Differences_Lparen_Rparen(.Tokens, config)
                Case 323
                    NewObject = CreateRule_Differencesoptions_With_All(.Tokens, config)
                Case 324
                    NewObject = CreateRule_Differencesoptions(.Tokens, config)
                Case 325
                    ' Cases 325 to 369 route the With, table-name, alias, materialize, from-table,
                    ' result-set, subquery, filter, column and join-list builders. Cases 352 to
                    ' 356 alone are five distinct Resultset builders.
                    NewObject = CreateRule_Withstm_With(.Tokens, config)
                Case 326
                    NewObject = CreateRule_Withstm(.Tokens, config)
                Case 327
                    NewObject = CreateRule_Withlist(.Tokens, config)
                Case 328
                    NewObject = CreateRule_Withlist2(.Tokens, config)
                Case 329
                    NewObject = CreateRule_Withitem_Lparen_Rparen(.Tokens, config)
                Case 330
                    NewObject = CreateRule_Withitem_Lparen_Rparen2(.Tokens, config)
                Case 331
                    NewObject = CreateRule_Databasename_Identifier(.Tokens, config)
                Case 332
                    NewObject = CreateRule_Tablename_Identifier(.Tokens, config)
                Case 333
                    NewObject = CreateRule_Materialize_Materialize(.Tokens, config)
                Case 334
                    NewObject = CreateRule_Materialize(.Tokens, config)
                Case 335
                    NewObject = CreateRule_Materializeinto_Into(.Tokens, config)
                Case 336
                    NewObject = CreateRule_Materializeinto(.Tokens, config)
                Case 337
                    NewObject = CreateRule_Tablealias(.Tokens, config)
                Case 338
                    NewObject = CreateRule_Tablealias2(.Tokens, config)
                Case 339
                    NewObject = CreateRule_Tablealiasname_Identifier(.Tokens, config)
                Case 340
                    NewObject = CreateRule_Optionaltablealiasname(.Tokens, config)
                Case 341
                    NewObject = CreateRule_Optionaltablealiasname2(.Tokens, config)
                Case 342
                    NewObject = CreateRule_Tablenamelist_Comma(.Tokens, config)
                Case 343
                    NewObject = CreateRule_Tablenamelist(.Tokens, config)
                Case 344
                    NewObject = CreateRule_Fromtablelist_Comma(.Tokens, config)
                Case 345
                    NewObject = CreateRule_Fromtablelist(.Tokens, config)
                Case 346
                    NewObject = CreateRule_Tablenameasalias(.Tokens, config)
                Case 347
                    NewObject = CreateRule_Emptyableexpressionlist(.Tokens, config)
                Case 348
                    NewObject = CreateRule_Emptyableexpressionlist2(.Tokens, config)
                Case 349
                    NewObject = CreateRule_Expressionlistoptional_Lparen_Rparen(.Tokens, config)
                Case 350
                    NewObject = CreateRule_Expressionlistoptional(.Tokens, config)
                Case 351
                    NewObject = CreateRule_Fromtable(.Tokens, config)
                Case 352
                    NewObject = CreateRule_Resultset(.Tokens, config)
                Case 353
                    NewObject = CreateRule_Resultset_Lparen_Rparen(.Tokens, config)
                Case 354
                    NewObject = CreateRule_Resultset2(.Tokens, config)
                Case 355
                    NewObject = CreateRule_Resultset_Openrowset_Lparen_Rparen(.Tokens, config)
                Case 356
                    NewObject = CreateRule_Resultset_Union_Lparen_Rparen(.Tokens, config)
                Case 357
                    NewObject = CreateRule_Subquery(.Tokens, config)
                Case 358
                    NewObject = CreateRule_Subquery2(.Tokens, config)
                Case 359
                    NewObject = CreateRule_Subquery3(.Tokens, config)
                Case 360
                    NewObject = CreateRule_Tablefilter_Filter_Lparen_Rparen(.Tokens, config)
                Case 361
                    NewObject = CreateRule_Tablefilter(.Tokens, config)
                Case 362
                    NewObject = CreateRule_Tablecolumns_Columns_Lparen_Rparen(.Tokens, config)
                Case 363
                    NewObject = CreateRule_Tablecolumns(.Tokens, config)
                Case 364
                    NewObject = CreateRule_Optionaladd_Add(.Tokens, config)
                Case 365
                    NewObject = CreateRule_Optionaladd(.Tokens, config)
                Case 366
                    NewObject = CreateRule_Joinlist(.Tokens, config)
                Case 367
                    NewObject = CreateRule_Joinlist2(.Tokens, config)
                Case 368
                    NewObject = CreateRule_Optionaljoinlist(.Tokens, config)
                Case 369
                    NewObject = CreateRule_Optionaljoinlist2(.Tokens, config)
                Case 370
                    ' Cases 370 to 411 cover the join forms, the on and using clauses, options,
                    ' column aliases, Checksnowflake, Whenpredicate and the join-type modifiers.
                    ' The Jointype builders take six consecutive indices, 398 to 403.
                    NewObject = CreateRule_Join_Join(.Tokens, config)
                Case 371
                    NewObject = CreateRule_Join_Cross_Join(.Tokens, config)
                Case 372
                    NewObject = CreateRule_Join_Cross_Apply(.Tokens, config)
                Case 373
                    NewObject = CreateRule_Join_Outer_Apply(.Tokens, config)
                Case 374
                    NewObject = CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(.Tokens, config)
                Case 375
                    NewObject = CreateRule_Crossfromtable(.Tokens, config)
                Case 376
                    NewObject = CreateRule_Crossfromtable_Where_Lparen_Rparen(.Tokens, config)
                Case 377
                    NewObject = CreateRule_On_On(.Tokens, config)
                Case 378
                    NewObject = CreateRule_On_Using(.Tokens, config)
                Case 379
                    NewObject = CreateRule_Optionalon(.Tokens, config)
                Case 380
                    NewObject = CreateRule_Optionalon2(.Tokens, config)
                Case 381
                    NewObject = CreateRule_Usingdefinition(.Tokens, config)
                Case 382
                    NewObject = CreateRule_Usingdefinition_Lparen_Rparen(.Tokens, config)
                Case 383
                    NewObject = CreateRule_Usingoption_Option_Lparen_Rparen(.Tokens, config)
                Case 384
                    NewObject = CreateRule_Usingoption(.Tokens, config)
                Case 385
                    NewObject = CreateRule_Option_Between(.Tokens, config)
                Case 386
                    NewObject = CreateRule_Option(.Tokens, config)
                Case 387
                    NewObject = CreateRule_Columnandaliaslist_Comma(.Tokens, config)
                Case 388
                    NewObject = CreateRule_Columnandaliaslist(.Tokens, config)
                Case 389
                    NewObject = CreateRule_Columnandalias(.Tokens, config)
                Case 390
                    NewObject = CreateRule_Optionalcolumnname(.Tokens, config)
                Case 391
                    NewObject = CreateRule_Optionalcolumnname2(.Tokens, config)
                Case 392
                    NewObject = CreateRule_Checksnowflake_Check_Snowflake(.Tokens, config)
                Case 393
                    NewObject = CreateRule_Checksnowflake(.Tokens, config)
                Case 394
                    NewObject = CreateRule_Checksnowflakelimit_Limit_Integerliteral(.Tokens, config)
                Case 395
                    NewObject = CreateRule_Checksnowflakelimit(.Tokens, config)
                Case 396
                    NewObject = CreateRule_Whenpredicate_When(.Tokens, config)
                Case 397
                    NewObject = CreateRule_Whenpredicate(.Tokens, config)
                Case 398
                    NewObject = CreateRule_Jointype_Inner(.Tokens, config)
                Case 399
                    NewObject = CreateRule_Jointype_Left(.Tokens, config)
                Case 400
                    NewObject = CreateRule_Jointype_Right(.Tokens, config)
                Case 401
                    NewObject = CreateRule_Jointype_Full(.Tokens, config)
                Case 402
                    NewObject = CreateRule_Jointype_Anti(.Tokens, config)
                Case 403
                    NewObject = CreateRule_Jointype_Semi(.Tokens, config)
                Case 404
                    NewObject = CreateRule_Remote_Remote(.Tokens, config)
                Case 405
                    NewObject = CreateRule_Remote(.Tokens, config)
                Case 406
                    NewObject = CreateRule_Outer_Outer(.Tokens, config)
                Case 407
                    NewObject = CreateRule_Outer(.Tokens, config)
                Case 408
                    NewObject = CreateRule_Joinsubtype_Multi(.Tokens, config)
                Case 409
                    NewObject = CreateRule_Joinsubtype_Lookup(.Tokens, config)
                Case 410
                    NewObject = CreateRule_Joinsubtype_Filter(.Tokens, config)
                Case 411
                    NewObject = CreateRule_Joinsubtype(.Tokens, config)
                Case 412
                    ' Cases 412 to 430 route the where, group, order-by, having and qualify clause
                    ' builders. Group clauses take three indices, 414 to 416, and sort types
                    ' another three, 424 to 426.
                    NewObject = CreateRule_Whereclause_Where(.Tokens, config)
                Case 413
                    NewObject = CreateRule_Whereclause(.Tokens, config)
                Case 414
                    NewObject = CreateRule_Groupclause_Group_By(.Tokens, config)
                Case 415
                    NewObject = CreateRule_Groupclause_Group_By_All(.Tokens, config)
                Case 416
                    NewObject = CreateRule_Groupclause(.Tokens, config)
                Case 417
                    NewObject = CreateRule_Orderby_Order_By(.Tokens, config)
                Case 418
                    NewObject = CreateRule_Optionalorderby(.Tokens, config)
                Case 419
                    NewObject = CreateRule_Optionalorderby2(.Tokens, config)
                Case 420
                    NewObject = CreateRule_Orderlist_Comma(.Tokens, config)
                Case 421
                    NewObject = CreateRule_Orderlist(.Tokens, config)
                Case 422
                    NewObject = CreateRule_Orderitem(.Tokens, config)
                Case 423
                    NewObject = CreateRule_Orderitem_All(.Tokens, config)
                Case 424
                    NewObject = CreateRule_Sorttype_Asc(.Tokens, config)
                Case 425
                    NewObject = CreateRule_Sorttype_Desc(.Tokens, config)
                Case 426
                    NewObject = CreateRule_Sorttype(.Tokens, config)
                Case 427
                    NewObject = CreateRule_Havingclause_Having(.Tokens, config)
                Case 428
                    NewObject = CreateRule_Havingclause(.Tokens, config)
                Case 429
                    NewObject = CreateRule_Qualifyclause_Qualify(.Tokens, config)
                Case 430
                    NewObject = CreateRule_Qualifyclause(.Tokens, config)
                Case 431
                    ' Cases 431 to 460 are the advanced predicate builders, and 484 to 513 are the
                    ' plain ones. The two comparison families, 435 to 460 and 489 to 513, are not
                    ' the same length: the advanced one has 26 members and the plain one 25,
                    ' because only the advanced family has Is_In_Lparen_Rparen at 458. A fixed
                    ' offset therefore maps the two only up to 457 and 511.
                    NewObject = CreateRule_Expressionorpredicate_And(.Tokens, config)
                Case 432
                    NewObject = CreateRule_Expressionorpredicate_Or(.Tokens, config)
                Case 433
                    NewObject = CreateRule_Expressionorpredicate(.Tokens, config)
                Case 434
                    NewObject = CreateRule_Predicatelistadvanced(.Tokens, config)
                Case 435
                    NewObject = CreateRule_Predicateadvanced_Eq(.Tokens, config)
                Case 436
                    NewObject = CreateRule_Predicateadvanced_Lt(.Tokens, config)
                Case 437
                    NewObject = CreateRule_Predicateadvanced_Lteq(.Tokens, config)
                Case 438
                    NewObject = CreateRule_Predicateadvanced_Gt(.Tokens, config)
                Case 439
                    NewObject = CreateRule_Predicateadvanced_Gteq(.Tokens, config)
                Case 440
                    NewObject = CreateRule_Predicateadvanced_Ltgt(.Tokens, config)
                Case 441
                    NewObject = CreateRule_Predicateadvanced_Exclameq(.Tokens, config)
                Case 442
                    NewObject = CreateRule_Predicateadvanced_Ends_With(.Tokens, config)
                Case 443
                    NewObject = CreateRule_Predicateadvanced_Starts_With(.Tokens, config)
                Case 444
                    NewObject = CreateRule_Predicateadvanced_Contains(.Tokens, config)
                Case 445
                    NewObject = CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(.Tokens, config)
                Case 446
                    NewObject = CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(.Tokens, config)
                Case 447
                    NewObject = CreateRule_Predicateadvanced_Contains_Lparen_Rparen(.Tokens, config)
                Case 448
                    NewObject = CreateRule_Predicateadvanced_Like(.Tokens, config)
                Case 449
                    NewObject = CreateRule_Predicateadvanced_Between_And(.Tokens, config)
                Case 450
                    NewObject = CreateRule_Predicateadvanced_Is_Null(.Tokens, config)
                Case 451
                    NewObject = CreateRule_Predicateadvanced_Is_Undefined(.Tokens, config)
                Case 452
                    NewObject = CreateRule_Predicateadvanced_Is_Select_all(.Tokens, config)
                Case 453
                    NewObject = CreateRule_Predicateadvanced_In_Lparen_Rparen(.Tokens, config)
                Case 454
                    NewObject = CreateRule_Predicateadvanced_In(.Tokens, config)
                Case 455
                    NewObject = CreateRule_Predicateadvanced_In_Lparen_Rparen2(.Tokens, config)
                Case 456
                    NewObject = CreateRule_Predicateadvanced_That_Lparen_Rparen(.Tokens, config)
                Case 457
                    NewObject = CreateRule_Predicateadvanced_Exists_Lparen_Rparen(.Tokens, config)
                Case 458
                    NewObject = CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(.Tokens, config)
                Case 459
                    NewObject = CreateRule_Predicateadvanced_Is_Distinct_From(.Tokens, config)
                Case 460
                    NewObject = CreateRule_Predicateadvanced(.Tokens, config)
                Case 461
                    ' Cases 461 to 464 are the advanced optional-limit builders, mirrored by 514
                    ' to 517 for the plain predicates. These two runs have equal length, so adding
                    ' 53 maps each advanced index to its plain partner, for example 461 + 53 = 514
                    ' for the Lt forms.
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Lt(.Tokens, config)
                Case 462
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Lteq(.Tokens, config)
                Case 463
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Eq(.Tokens, config)
                Case 464
                    NewObject = CreateRule_Optionaladditionallimitadvanced(.Tokens, config)
                Case 465
                    NewObject = CreateRule_Exclusiveoptional(.Tokens, config)
                Case 466
                    NewObject = CreateRule_Exclusiveoptional2(.Tokens, config)
                Case 467
                    NewObject = CreateRule_Exclusive_Exclusive(.Tokens, config)
                Case 468
                    NewObject = CreateRule_Exclusive_Excl(.Tokens, config)
                Case 469
                    NewObject = CreateRule_Inclusive_Inclusive(.Tokens, config)
                Case 470
                    NewObject = CreateRule_Inclusive_Incl(.Tokens, config)
                Case 471
                    NewObject = CreateRule_Inclusive(.Tokens, config)
                Case 472
                    ' Cases 472 to 483 are the advanced expression builders. The additive group at
                    ' 472 to 475 has four members, but its plain counterpart at 522 to 524 has
                    ' three, because the advanced group also has a Times form at 475. The
                    ' multiplicative and unary groups of four line up, for example 476 + 49 = 525.
                    NewObject = CreateRule_Expressionadvanced_Plus(.Tokens, config)
                Case 473
                    NewObject = CreateRule_Expressionadvanced_Minus(.Tokens, config)
                Case 474
                    NewObject = CreateRule_Expressionadvanced(.Tokens, config)
                Case 475
                    NewObject = CreateRule_Expressionadvanced_Times(.Tokens, config)
                Case 476
                    NewObject = CreateRule_Multexpressionadvanced_Times(.Tokens, config)
                Case 477
                    NewObject = CreateRule_Multexpressionadvanced_Div(.Tokens, config)
                Case 478
                    NewObject = CreateRule_Multexpressionadvanced_Percent(.Tokens, config)
                Case 479
                    NewObject = CreateRule_Multexpressionadvanced(.Tokens, config)
                Case 480
                    NewObject = CreateRule_Unaryexpadvanced_Minus(.Tokens, config)
                Case 481
                    NewObject = CreateRule_Unaryexpadvanced_Plus(.Tokens, config)
                Case 482
                    NewObject = CreateRule_Unaryexpadvanced_Tilde(.Tokens, config)
                Case 483
                    NewObject = CreateRule_Unaryexpadvanced(.Tokens, config)
                Case 484
                    ' Cases 484 to 488 route the predicate-concatenation and Not builders that
                    ' lead into the plain predicate family starting at 489.
                    NewObject = CreateRule_Predicateconcat_And(.Tokens, config)
                Case 485
                    NewObject = CreateRule_Predicateconcat_Or(.Tokens, config)
                Case 486
                    NewObject = CreateRule_Predicateconcat(.Tokens, config)
                Case 487
                    NewObject = CreateRule_Not_Not(.Tokens, config)
                Case 488
                    NewObject = CreateRule_Not(.Tokens, config)
                Case 489
                    NewObject = CreateRule_Predicate_Eq(.Tokens, config)
                Case 490
                    NewObject = CreateRule_Predicate_Lt(.Tokens, config)
                Case 491
                    NewObject = CreateRule_Predicate_Lteq(.Tokens, config)
                Case 492
                    NewObject = CreateRule_Predicate_Gt(.Tokens, config)
                Case 493
                    NewObject = CreateRule_Predicate_Gteq(.Tokens, config)
                Case 494
                    NewObject = CreateRule_Predicate_Ltgt(.Tokens, config)
                Case 495
                    NewObject = CreateRule_Predicate_Exclameq(.Tokens, config)
                Case 496
                    NewObject = CreateRule_Predicate_Ends_With(.Tokens, config)
                Case 497
                    NewObject = CreateRule_Predicate_Starts_With(.Tokens, config)
                Case 498
                    NewObject = CreateRule_Predicate_Contains(.Tokens, config)
                Case 499
                    NewObject = CreateRule_Predicate_Ends_With_Lparen_Rparen(.Tokens, config)
                Case 500
                    NewObject = CreateRule_Predicate_Starts_With_Lparen_Rparen(.Tokens, config)
                Case 501
                    NewObject = CreateRule_Predicate_Contains_Lparen_Rparen(.Tokens, config)
                Case 502
                    NewObject = CreateRule_Predicate_Like(.Tokens, config)
                Case 503
                    NewObject = CreateRule_Predicate_Between_And(.Tokens, config)
                Case 504
                    NewObject = CreateRule_Predicate_Is_Null(.Tokens, config)
                Case 505
                    NewObject = CreateRule_Predicate_Is_Undefined(.Tokens, config)
                Case 506
                    NewObject = CreateRule_Predicate_Is_Select_all(.Tokens, config)
                Case 507
                    NewObject = CreateRule_Predicate_In_Lparen_Rparen(.Tokens, config)
                Case 508
                    NewObject = CreateRule_Predicate_In(.Tokens, config)
                Case 509
                    NewObject = CreateRule_Predicate_In_Lparen_Rparen2(.Tokens, config)
                Case 510
                    NewObject = CreateRule_Predicate_That_Lparen_Rparen(.Tokens, config)
                Case 511
                    NewObject = CreateRule_Predicate_Exists_Lparen_Rparen(.Tokens, config)
                Case 512
                    NewObject = CreateRule_Predicate_Is_Distinct_From(.Tokens, config)
                Case 513
                    NewObject = CreateRule_Predicate(.Tokens, config)
                Case 514
                    NewObject = CreateRule_Optionaladditionallimit_Lt(.Tokens, config)
                Case 515
                    NewObject = CreateRule_Optionaladditionallimit_Lteq(.Tokens, config)
                Case 516
                    NewObject = CreateRule_Optionaladditionallimit_Eq(.Tokens, config)
                Case 517
                    NewObject = CreateRule_Optionaladditionallimit(.Tokens, config)
                Case 518
                    ' Cases 518 to 547 cover the That-subquery builders, expression lists, plain
                    ' expressions, collation, column filter clauses, additional tables, and
                    ' expression-or-predicate lists.
                    NewObject = CreateRule_Thatsubquery(.Tokens, config)
                Case 519
                    NewObject = CreateRule_Thatsubquery2(.Tokens, config)
                Case 520
                    NewObject = CreateRule_Expressionlist_Comma(.Tokens, config)
                Case 521
                    NewObject = CreateRule_Expressionlist(.Tokens, config)
                Case 522
                    NewObject = CreateRule_Expression_Plus(.Tokens, config)
                Case 523
                    NewObject = CreateRule_Expression_Minus(.Tokens, config)
                Case 524
                    NewObject = CreateRule_Expression(.Tokens, config)
                Case 525
                    NewObject = CreateRule_Multexpression_Times(.Tokens, config)
                Case 526
                    NewObject = CreateRule_Multexpression_Div(.Tokens, config)
                Case 527
                    NewObject = CreateRule_Multexpression_Percent(.Tokens, config)
                Case 528
                    NewObject = CreateRule_Multexpression(.Tokens, config)
                Case 529
                    NewObject = CreateRule_Unaryexp_Minus(.Tokens, config)
                Case 530
                    NewObject = CreateRule_Unaryexp_Plus(.Tokens, config)
                Case 531
                    NewObject = CreateRule_Unaryexp_Tilde(.Tokens, config)
                Case 532
                    NewObject = CreateRule_Unaryexp(.Tokens, config)
                Case 533
                    NewObject = CreateRule_Collation_Collate(.Tokens, config)
                Case 534
                    NewObject = CreateRule_Optionalcollation(.Tokens, config)
                Case 535
                    NewObject = CreateRule_Optionalcollation2(.Tokens, config)
                Case 536
                    NewObject = CreateRule_Collationname_Identifier(.Tokens, config)
                Case 537
                    NewObject = CreateRule_Collationname_Default(.Tokens, config)
                Case 538
                    NewObject = CreateRule_Columnfilterclause_Where_Lparen_Rparen(.Tokens, config)
                Case 539
                    NewObject = CreateRule_Columnfilterclause_Case_Lparen_Rparen(.Tokens, config)
                Case 540
                    NewObject = CreateRule_Columnfilterclause_Filter_Lparen_Rparen(.Tokens, config)
                Case 541
                    NewObject = CreateRule_Columnfilterclause(.Tokens, config)
                Case 542
                    NewObject = CreateRule_Additionaltable_Using_Lparen_Rparen(.Tokens, config)
                Case 543
                    NewObject = CreateRule_Additionaltable(.Tokens, config)
                Case 544
                    NewObject = CreateRule_Emptyableexpressionorpredicatelist(.Tokens, config)
                Case 545
                    NewObject = CreateRule_Emptyableexpressionorpredicatelist2(.Tokens, config)
                Case 546
                    NewObject = CreateRule_Expressionorpredicatelist(.Tokens, config)
                Case 547
                    NewObject = CreateRule_Expressionorpredicatelist_Comma(.Tokens, config)
                Case 548
                    ' Cases 548 to 558 are the special-function builders and the four
                    ' Specialfunctionname forms at 555 to 558. Three of the special-function
                    ' builders differ only in their Lparen, Comma and Rparen suffixes, at 550 to
                    ' 552.
                    NewObject = CreateRule_Specialfunction_Cast_Lparen_As_Rparen(.Tokens, config)
                Case 549
                    NewObject = CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(.Tokens, config)
                Case 550
                    NewObject = CreateRule_Specialfunction_Lparen_Rparen(.Tokens, config)
                Case 551
                    NewObject = CreateRule_Specialfunction_Lparen_Comma_Rparen(.Tokens, config)
                Case 552
                    NewObject = CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(.Tokens, config)
                Case 553
                    NewObject = CreateRule_Specialfunction_Lparen_Rparen2(.Tokens, config)
                Case 554
                    NewObject = CreateRule_Specialfunction(.Tokens, config)
                Case 555
                    NewObject = CreateRule_Specialfunctionname_Left(.Tokens, config)
                Case 556
                    NewObject = CreateRule_Specialfunctionname_Right(.Tokens, config)
                Case 557
                    NewObject = CreateRule_Specialfunctionname_Replace(.Tokens, config)
                Case 558
                    NewObject = CreateRule_Specialfunctionname_Concat(.Tokens, config)
                Case 559
                    ' Cases 559 to 591 route the over clause, database functions, string
                    ' aggregation, within group, partition lists, framing and frame bounds.
                    ' Framing has six builders at 575 to 580, and bound types have five at 587 to
                    ' 591.
                    NewObject = CreateRule_Optionalover(.Tokens, config)
                Case 560
                    NewObject = CreateRule_Optionalover2(.Tokens, config)
                Case 561
                    NewObject = CreateRule_Over_Over_Lparen_Rparen(.Tokens, config)
                Case 562
                    NewObject = CreateRule_Overdefinition(.Tokens, config)
                Case 563
                    NewObject = CreateRule_Dbfunction(.Tokens, config)
                Case 564
                    NewObject = CreateRule_Dbfunction2(.Tokens, config)
                Case 565
                    NewObject = CreateRule_String_agg_String_agg_Lparen_Rparen(.Tokens, config)
                Case 566
                    NewObject = CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(.Tokens, config)
                Case 567
                    NewObject = CreateRule_Withingroup(.Tokens, config)
                Case 568
                    NewObject = CreateRule_Partitionlist(.Tokens, config)
                Case 569
                    NewObject = CreateRule_Partitionlist2(.Tokens, config)
                Case 570
                    NewObject = CreateRule_Optionalcolumnnamelist(.Tokens, config)
                Case 571
                    NewObject = CreateRule_Optionalcolumnnamelist2(.Tokens, config)
                Case 572
                    NewObject = CreateRule_Partitionword_Partition(.Tokens, config)
                Case 573
                    NewObject = CreateRule_Optionalby_By(.Tokens, config)
                Case 574
                    NewObject = CreateRule_Optionalby(.Tokens, config)
                Case 575
                    NewObject = CreateRule_Framing(.Tokens, config)
                Case 576
                    NewObject = CreateRule_Framing_Previous_Rows(.Tokens, config)
                Case 577
                    NewObject = CreateRule_Framing_All_Rows(.Tokens, config)
                Case 578
                    NewObject = CreateRule_Framing_Next_Row(.Tokens, config)
                Case 579
                    NewObject = CreateRule_Framing_Previous_Row(.Tokens, config)
                Case 580
                    NewObject = CreateRule_Framing2(.Tokens, config)
                Case 581
                    NewObject = CreateRule_Frametype_Rows(.Tokens, config)
                Case 582
                    NewObject = CreateRule_Frametype_Range(.Tokens, config)
                Case 583
                    NewObject = CreateRule_Framerange(.Tokens, config)
                Case 584
                    NewObject = CreateRule_Framerange2(.Tokens, config)
                Case 585
                    NewObject = CreateRule_Start(.Tokens, config)
                Case 586
                    NewObject = CreateRule_Between_Between_And(.Tokens, config)
                Case 587
                    NewObject = CreateRule_Bound_Unbounded_Preceding(.Tokens, config)
                Case 588
                    NewObject = CreateRule_Bound_Integerliteral_Preceding(.Tokens, config)
                Case 589
                    NewObject = CreateRule_Bound_Current_Row(.Tokens, config)
                Case 590
                    NewObject = CreateRule_Bound_Integerliteral_Following(.Tokens, config)
                Case 591
                    NewObject = CreateRule_Bound_Unbounded_Following(.Tokens, config)
                Case 592
                    ' Cases 592 to 627 cover the case and if-style forms, case-when lists, the
                    ' Tdfunctionname and Iiffunction builders, style, function arguments,
                    ' distinct, argument lists and window arguments. The six Iiffunction builders
                    ' sit at 608 to 613.
                    NewObject = CreateRule_Case_Case_End(.Tokens, config)
                Case 593
                    NewObject = CreateRule_Case_Iflparen_Rparen(.Tokens, config)
                Case 594
                    NewObject = CreateRule_Case_Iflparen_Comma_Rparen(.Tokens, config)
                Case 595
                    NewObject = CreateRule_Case_Iflparen_Comma_Comma_Rparen(.Tokens, config)
                Case 596
                    NewObject = CreateRule_Casetype(.Tokens, config)
                Case 597
                    NewObject = CreateRule_Casetype2(.Tokens, config)
                Case 598
                    NewObject = CreateRule_Casewhenlist(.Tokens, config)
                Case 599
                    NewObject = CreateRule_Casewhenlist2(.Tokens, config)
                Case 600
                    NewObject = CreateRule_Casewhen_When_Then(.Tokens, config)
                Case 601
                    NewObject = CreateRule_Casewhen_Value_When(.Tokens, config)
                Case 602
                    NewObject = CreateRule_Caseelse_Else(.Tokens, config)
                Case 603
                    NewObject = CreateRule_Caseelse(.Tokens, config)
                Case 604
                    NewObject = CreateRule_Tdfunctionname_Td(.Tokens, config)
                Case 605
                    NewObject = CreateRule_Tdfunctionname_Ytd(.Tokens, config)
                Case 606
                    NewObject = CreateRule_Tdfunctionname_Qtd(.Tokens, config)
                Case 607
                    NewObject = CreateRule_Tdfunctionname_Mtd(.Tokens, config)
                Case 608
                    NewObject = CreateRule_Iiffunction_Iif(.Tokens, config)
                Case 609
                    NewObject = CreateRule_Iiffunction_Sumif(.Tokens, config)
                Case 610
                    NewObject = CreateRule_Iiffunction_Maxif(.Tokens, config)
                Case 611
                    NewObject = CreateRule_Iiffunction_Minif(.Tokens, config)
                Case 612
                    NewObject = CreateRule_Iiffunction_Countif(.Tokens, config)
                Case 613
                    NewObject = CreateRule_Iiffunction_Avgif(.Tokens, config)
                Case 614
                    NewObject = CreateRule_Style_Comma_Integerliteral(.Tokens, config)
                Case 615
                    NewObject = CreateRule_Style_Comma(.Tokens, config)
                Case 616
                    NewObject = CreateRule_Style(.Tokens, config)
                Case 617
                    NewObject = CreateRule_Functionargumentsoptional(.Tokens, config)
                Case 618
                    NewObject = CreateRule_Functionargumentsoptional2(.Tokens, config)
                Case 619
                    NewObject = CreateRule_Functionarguments_Lparen_Rparen(.Tokens, config)
                Case 620
                    NewObject = CreateRule_Distinct_Distinct(.Tokens, config)
                Case 621
                    NewObject = CreateRule_Distinct(.Tokens, config)
                Case 622
                    NewObject = CreateRule_Argumentlist_Comma(.Tokens, config)
                Case 623
                    NewObject = CreateRule_Argumentlist(.Tokens, config)
                Case 624
                    NewObject = CreateRule_Argumentlist2(.Tokens, config)
                Case 625
                    NewObject = CreateRule_Argumentitem(.Tokens, config)
                Case 626
                    NewObject = CreateRule_Argumentitem_Eq(.Tokens, config)
                Case 627
                    NewObject = CreateRule_Windowargument(.Tokens, config)
                Case 628
                    ' Cases 628 to 635 route the for-each, if, else, while and break builders. The
                    ' solo if at 630 and the if-else at 631 are separate methods.
                    NewObject = CreateRule_Foreachclause_For_Each(.Tokens, config)
                Case 629
                    NewObject = CreateRule_Foreachclause(.Tokens, config)
                Case 630
                    NewObject = CreateRule_Soloifstm_If(.Tokens, config)
                Case 631
                    NewObject = CreateRule_Ifelsestm_If(.Tokens, config)
                Case 632
                    NewObject = CreateRule_Else_Else(.Tokens, config)
                Case 633
                    NewObject = CreateRule_Else(.Tokens, config)
                Case 634
                    NewObject = CreateRule_Whilestm_While(.Tokens, config)
                Case 635
                    NewObject = CreateRule_Breakstm_Break(.Tokens, config)
                Case 636
                    ' Cases 636 to 655 cover delete, truncate, insert and bulk insert, the
                    ' combined truncate-or-delete forms, the four update builders at 650 to 653,
                    ' and the combined delete-and-insert and truncate-and-insert builders.
                    NewObject = CreateRule_Deletestm_Delete_From(.Tokens, config)
                Case 637
                    NewObject = CreateRule_Deletestm_Delete(.Tokens, config)
                Case 638
                    NewObject = CreateRule_Truncatestm_Truncate_Table(.Tokens, config)
                Case 639
                    NewObject = CreateRule_Insertstm_Insert_Lparen_Rparen(.Tokens, config)
                Case 640
                    NewObject = CreateRule_Insertstm_Insert(.Tokens, config)
                Case 641
                    NewObject = CreateRule_Insertvalues_Values_Lparen_Rparen(.Tokens, config)
                Case 642
                    NewObject = CreateRule_Insertvalues(.Tokens, config)
                Case 643
                    NewObject = CreateRule_Bulkstm_Bulk(.Tokens, config)
                Case 644
                    NewObject = CreateRule_Bulkinsertstm_Bulkinsert_From(.Tokens, config)
                Case 645
                    NewObject = CreateRule_Withbulkinsertoptions(.Tokens, config)
                Case 646
                    NewObject = CreateRule_Withbulkinsertoptions_Semi(.Tokens, config)
                Case 647
                    NewObject = CreateRule_Truncateordeleteand_Truncate_And(.Tokens, config)
                Case 648
                    NewObject = CreateRule_Truncateordeleteand_Delete_And(.Tokens, config)
                Case 649
                    NewObject = CreateRule_Truncateordeleteand(.Tokens, config)
                Case 650
                    NewObject = CreateRule_Updatestm_Update_Set(.Tokens, config)
                Case 651
                    NewObject = CreateRule_Updatestm_Update(.Tokens, config)
                Case 652
                    NewObject = CreateRule_Updatestm_Updateall(.Tokens, config)
                Case 653
                    NewObject = CreateRule_Updatestm_Updatehistory(.Tokens, config)
                Case 654
                    NewObject = CreateRule_Deleteandinsertstm_Deleteandinsert(.Tokens, config)
                Case 655
                    NewObject = CreateRule_Truncateandinsertstm_Truncateandinsert(.Tokens, config)
                Case 656
                    ' Cases 656 to 698 route the merge statement and its options, the seven
                    ' Mergetype builders at 667 to 673, table aliases, the when-matched clauses,
                    ' partitions, optional from, and three Source builders at 696 to 698.
                    NewObject = CreateRule_Mergestm_Merge_Using_On(.Tokens, config)
                Case 657
                    NewObject = CreateRule_Mergestm_Merge(.Tokens, config)
                Case 658
                    NewObject = CreateRule_Etlbasicoptions(.Tokens, config)
                Case 659
                    NewObject = CreateRule_Optionalidentity_Lparen_Rparen(.Tokens, config)
                Case 660
                    NewObject = CreateRule_Optionalidentity(.Tokens, config)
                Case 661
                    NewObject = CreateRule_Noaudit_No_audit(.Tokens, config)
                Case 662
                    NewObject = CreateRule_Noaudit(.Tokens, config)
                Case 663
                    NewObject = CreateRule_Nobk_No_bk(.Tokens, config)
                Case 664
                    NewObject = CreateRule_Nobk(.Tokens, config)
                Case 665
                    NewObject = CreateRule_Noalter_No_alter(.Tokens, config)
                Case 666
                    NewObject = CreateRule_Noalter(.Tokens, config)
                Case 667
                    NewObject = CreateRule_Mergetype_Upsert(.Tokens, config)
                Case 668
                    NewObject = CreateRule_Mergetype_Clone(.Tokens, config)
                Case 669
                    NewObject = CreateRule_Mergetype_Soft_Delete(.Tokens, config)
                Case 670
                    NewObject = CreateRule_Mergetype_History(.Tokens, config)
                Case 671
                    NewObject = CreateRule_Mergetype_All(.Tokens, config)
                Case 672
                    NewObject = CreateRule_Mergetype_Incremental(.Tokens, config)
                Case 673
                    NewObject = CreateRule_Mergetype_Update(.Tokens, config)
                Case 674
                    NewObject = CreateRule_Mergetype(.Tokens, config)
                Case 675
                    NewObject = CreateRule_Tableasalias(.Tokens, config)
                Case 676
                    NewObject = CreateRule_Tableasalias_As(.Tokens, config)
                Case 677
                    NewObject = CreateRule_Whenmatched_Whenmatched_Then_Update_Set(.Tokens, config)
                Case 678
                    NewObject = CreateRule_Whenmatched(.Tokens, config)
                Case 679
                    NewObject = CreateRule_Whenmatchedand_And(.Tokens, config)
                Case 680
                    NewObject = CreateRule_Whenmatchedand(.Tokens, config)
                Case 681
                    NewObject = CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(.Tokens, config)
                Case 682
                    NewObject = CreateRule_Whennotmatched(.Tokens, config)
                Case 683
                    NewObject = CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(.Tokens, config)
                Case 684
                    NewObject = CreateRule_Whennotmatchedbysource(.Tokens, config)
                Case 685
                    NewObject = CreateRule_Whennotmatchedbysourceaction_Update_Set(.Tokens, config)
                Case 686
                    NewObject = CreateRule_Whennotmatchedbysourceaction_Delete(.Tokens, config)
                Case 687
                    NewObject = CreateRule_All_All(.Tokens, config)
                Case 688
                    NewObject = CreateRule_All(.Tokens, config)
                Case 689
                    NewObject = CreateRule_Into_Into(.Tokens, config)
                Case 690
                    NewObject = CreateRule_Into(.Tokens, config)
                Case 691
                    NewObject = CreateRule_Partition_Partition_Lparen_Rparen(.Tokens, config)
                Case 692
                    NewObject = CreateRule_Optionalpartition(.Tokens, config)
                Case 693
                    NewObject = CreateRule_Optionalpartition2(.Tokens, config)
                Case 694
                    NewObject = CreateRule_Optionalfrom_From(.Tokens, config)
                Case 695
                    NewObject = CreateRule_Optionalfrom(.Tokens, config)
                Case 696
                    NewObject = CreateRule_Source(.Tokens, config)
                Case 697
                    NewObject = CreateRule_Source_Lparen_Rparen(.Tokens, config)
                Case 698
                    NewObject = CreateRule_Source2(.Tokens, config)
                Case 699
                    ' Cases 699 to 714 cover creating and dropping views and extended properties.
                    ' The four Extendedpropertytarget builders sit at 710 to 713.
                    NewObject = CreateRule_Dropviewstm_Drop_View(.Tokens, config)
                Case 700
                    NewObject = CreateRule_Createviewstm_Create_View(.Tokens, config)
                Case 701
                    NewObject = CreateRule_View(.Tokens, config)
                Case 702
                    NewObject = CreateRule_Viewcontent(.Tokens, config)
                Case 703
                    NewObject = CreateRule_Viewcontent2(.Tokens, config)
                Case 704
                    NewObject = CreateRule_Viewname_Identifier(.Tokens, config)
                Case 705
                    NewObject = CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On(.Tokens, config)
                Case 706
                    NewObject = CreateRule_Createextendedpropertystm_Create_Extended_Property_On(.Tokens, config)
                Case 707
                    NewObject = CreateRule_Extendedpropertyvalue_As(.Tokens, config)
                Case 708
                    NewObject = CreateRule_Extendedpropertyvalue(.Tokens, config)
                Case 709
                    NewObject = CreateRule_Extendedpropertyvalue2(.Tokens, config)
                Case 710
                    NewObject = CreateRule_Extendedpropertytarget_Procedure(.Tokens, config)
                Case 711
                    NewObject = CreateRule_Extendedpropertytarget_Table(.Tokens, config)
                Case 712
                    NewObject = CreateRule_Extendedpropertytarget_Column_Lparen_Rparen(.Tokens, config)
                Case 713
                    NewObject = CreateRule_Extendedpropertytarget_Database(.Tokens, config)
                Case 714
                    NewObject = CreateRule_Extendedpropertyname_Identifier(.Tokens, config)
                Case 715
                    ' Cases 715 to 743 route creating and dropping procedures and their bodies,
                    ' parameters, output markers, As forms and default values. Three Procedurebody
                    ' builders sit at 722 to 724.
                    NewObject = CreateRule_Dropprocedurestm_Drop_Procedure(.Tokens, config)
                Case 716
                    NewObject = CreateRule_Createprocedurestm_Create_Procedure(.Tokens, config)
                Case 717
                    NewObject = CreateRule_Proceduretype_Main(.Tokens, config)
                Case 718
                    NewObject = CreateRule_Proceduretype(.Tokens, config)
                Case 719
                    NewObject = CreateRule_Procedure(.Tokens, config)
                Case 720
                    NewObject = CreateRule_Optionalprocedurename(.Tokens, config)
                Case 721
                    NewObject = CreateRule_Optionalprocedurename2(.Tokens, config)
                Case 722
                    NewObject = CreateRule_Procedurebody(.Tokens, config)
                Case 723
                    NewObject = CreateRule_Procedurebody2(.Tokens, config)
                Case 724
                    NewObject = CreateRule_Procedurebody3(.Tokens, config)
                Case 725
                    NewObject = CreateRule_Procedureparams_Lparen_Rparen(.Tokens, config)
                Case 726
                    NewObject = CreateRule_Procedureparams(.Tokens, config)
                Case 727
                    NewObject = CreateRule_Procedurename_Identifier(.Tokens, config)
                Case 728
                    NewObject = CreateRule_Functionname_Identifier(.Tokens, config)
                Case 729
                    NewObject = CreateRule_Withoutlogger_Without_Logger(.Tokens, config)
                Case 730
                    NewObject = CreateRule_Withoutlogger(.Tokens, config)
                Case 731
                    NewObject = CreateRule_Parameterlist_Comma(.Tokens, config)
                Case 732
                    NewObject = CreateRule_Parameterlist(.Tokens, config)
                Case 733
                    NewObject = CreateRule_Parameterlist2(.Tokens, config)
                Case 734
                    NewObject = CreateRule_Parameter(.Tokens, config)
                Case 735
                    NewObject = CreateRule_Parameter2(.Tokens, config)
                Case 736
                    NewObject = CreateRule_Output_Out(.Tokens, config)
                Case 737
                    NewObject = CreateRule_Output_Output(.Tokens, config)
                Case 738
                    NewObject = CreateRule_Output(.Tokens, config)
                Case 739
                    NewObject = CreateRule_As_As(.Tokens, config)
                Case 740
                    NewObject = CreateRule_As_Is(.Tokens, config)
                Case 741
                    NewObject = CreateRule_As(.Tokens, config)
                Case 742
                    NewObject = CreateRule_Defaultvalue_Eq(.Tokens, config)
                Case 743
                    NewObject = CreateRule_Defaultvalue(.Tokens, config)
                Case 744
                    ' Cases 744 to 754 cover creating and dropping functions and files, along with
                    ' the return statements. Returnstm_Return at 748 and Returnstm_Return2 at 749
                    ' are separate builders.
                    NewObject = CreateRule_Dropfunctionstm_Drop_Function(.Tokens, config)
                Case 745
                    NewObject = CreateRule_Createfunctionstm_Create_Function(.Tokens, config)
                Case 746
                    NewObject = CreateRule_Function_Lparen_Rparen_Returns(.Tokens, config)
                Case 747
                    NewObject = CreateRule_Function_Lparen_Rparen_Returns_Table(.Tokens, config)
                Case 748
                    NewObject = CreateRule_Returnstm_Return(.Tokens, config)
                Case 749
                    NewObject = CreateRule_Returnstm_Return2(.Tokens, config)
                Case 750
                    NewObject = CreateRule_Functionbody(.Tokens, config)
                Case 751
                    NewObject = CreateRule_Functionbody2(.Tokens, config)
                Case 752
                    NewObject = CreateRule_Createfilestm_Create_File(.Tokens, config)
                Case 753
                    NewObject = CreateRule_Filekey(.Tokens, config)
                Case 754
                    NewObject = CreateRule_Dropfilestm_Drop_File(.Tokens, config)
                Case 755
                    ' Cases 755 to 774 route the logger declaration, logger names, clause lists,
                    ' and the procedure and statement initialization and finalization builders.
                    ' Clausetype has four forms at 765 to 768.
                    NewObject = CreateRule_Declarelogger_Declare_Semi(.Tokens, config)
                Case 756
                    NewObject = CreateRule_Logger_Logger(.Tokens, config)
                Case 757
                    NewObject = CreateRule_Default_Default(.Tokens, config)
                Case 758
                    NewObject = CreateRule_Default(.Tokens, config)
                Case 759
                    NewObject = CreateRule_Loggername_Identifier(.Tokens, config)
                Case 760
                    NewObject = CreateRule_Optionalparameterlist_Lparen_Rparen(.Tokens, config)
                Case 761
                    NewObject = CreateRule_Optionalparameterlist(.Tokens, config)
                Case 762
                    NewObject = CreateRule_Loggerclauselist(.Tokens, config)
                Case 763
                    NewObject = CreateRule_Loggerclauselist2(.Tokens, config)
                Case 764
                    NewObject = CreateRule_Loggerclause_Begin_End(.Tokens, config)
                Case 765
                    NewObject = CreateRule_Clausetype(.Tokens, config)
                Case 766
                    NewObject = CreateRule_Clausetype2(.Tokens, config)
                Case 767
                    NewObject = CreateRule_Clausetype3(.Tokens, config)
                Case 768
                    NewObject = CreateRule_Clausetype4(.Tokens, config)
                Case 769
                    NewObject = CreateRule_Procedureinit_Procedure(.Tokens, config)
                Case 770
                    NewObject = CreateRule_Procedurefinalizization_Procedure(.Tokens, config)
                Case 771
                    NewObject = CreateRule_Statementinit_Statement(.Tokens, config)
                Case 772
                    NewObject = CreateRule_Statementfinalizization_Statement(.Tokens, config)
                Case 773
                    NewObject = CreateRule_Initialization_Initialization(.Tokens, config)
                Case 774
                    NewObject = CreateRule_Finalization_Finalization(.Tokens, config)
                Case 775
                    ' Cases 775 to 789 cover declare statements, declaration lists, on/off values,
                    ' the two set-statement builders at 787 and 788, and variable names.
                    NewObject = CreateRule_Declarestm_Declare(.Tokens, config)
                Case 776
                    NewObject = CreateRule_Declarelist(.Tokens, config)
                Case 777
                    NewObject = CreateRule_Declarelist2(.Tokens, config)
                Case 778
                    NewObject = CreateRule_Optionaldeclarelist(.Tokens, config)
                Case 779
                    NewObject = CreateRule_Optionaldeclarelist2(.Tokens, config)
                Case 780
                    NewObject = CreateRule_Variabledeclaration(.Tokens, config)
                Case 781
                    NewObject = CreateRule_Variabledeclaration_Eq(.Tokens, config)
                Case 782
                    NewObject = CreateRule_Variabledeclarationlist_Comma(.Tokens, config)
                Case 783
                    NewObject = CreateRule_Variabledeclarationlist(.Tokens, config)
                Case 784
                    NewObject = CreateRule_Onoff_On(.Tokens, config)
                Case 785
                    NewObject = CreateRule_Onoff_Off(.Tokens, config)
                Case 786
                    NewObject = CreateRule_Onoff(.Tokens, config)
                Case 787
                    NewObject = CreateRule_Setstm_Set(.Tokens, config)
                Case 788
                    NewObject = CreateRule_Setstm_Set2(.Tokens, config)
                Case 789
                    NewObject = CreateRule_Variablename_Identifier(.Tokens, config)
                Case 790
                    ' Cases 790 to 801 route execute statements, procedure names, and the Execute
                    ' and Exec keyword forms at 795 and 796, which reach different builders, plus
                    ' execute parameters.
                    NewObject = CreateRule_Executestm(.Tokens, config)
                Case 791
                    NewObject = CreateRule_Executestm_Eq(.Tokens, config)
                Case 792
                    NewObject = CreateRule_Executeprocedurename(.Tokens, config)
                Case 793
                    NewObject = CreateRule_Executeprocedurename_Load(.Tokens, config)
                Case 794
                    NewObject = CreateRule_Executeprocedurename_Bulk(.Tokens, config)
                Case 795
                    NewObject = CreateRule_Executeword_Execute(.Tokens, config)
                Case 796
                    NewObject = CreateRule_Executeword_Exec(.Tokens, config)
                Case 797
                    NewObject = CreateRule_Execparams_Comma(.Tokens, config)
                Case 798
                    NewObject = CreateRule_Execparams(.Tokens, config)
                Case 799
                    NewObject = CreateRule_Execparams2(.Tokens, config)
                Case 800
                    NewObject = CreateRule_Execparam(.Tokens, config)
                Case 801
                    NewObject = CreateRule_Execparam_Eq(.Tokens, config)
                Case 802
                    ' Cases 802 to 872 cover create table, drop table, existence guards, column
                    ' definitions and constraints. Columnconstraint alone takes six indices, 840
                    ' to 845, and Tableconstraintdefinition takes four, 826 to 829.
                    NewObject = CreateRule_Createtablestm_Create_Table_Lparen_Rparen(.Tokens, config)
                Case 803
                    NewObject = CreateRule_Createtablestm_Create_Table(.Tokens, config)
                Case 804
                    NewObject = CreateRule_Fact_Fact(.Tokens, config)
                Case 805
                    NewObject = CreateRule_Fact(.Tokens, config)
                Case 806
                    NewObject = CreateRule_Optionalrows(.Tokens, config)
                Case 807
                    NewObject = CreateRule_Optionalrows2(.Tokens, config)
                Case 808
                    NewObject = CreateRule_Droptablestm_Drop_Table(.Tokens, config)
                Case 809
                    NewObject = CreateRule_Oralterorreplace_Or_Alter(.Tokens, config)
                Case 810
                    NewObject = CreateRule_Oralterorreplace_Or_Replace(.Tokens, config)
                Case 811
                    NewObject = CreateRule_Oralterorreplace(.Tokens, config)
                Case 812
                    NewObject = CreateRule_Ifexists_If_Exists(.Tokens, config)
                Case 813
                    NewObject = CreateRule_Ifexists(.Tokens, config)
                Case 814
                    NewObject = CreateRule_Ifnotexists_If_Not_Exists(.Tokens, config)
                Case 815
                    NewObject = CreateRule_Ifnotexists(.Tokens, config)
                Case 816
                    NewObject = CreateRule_Createcolumnlist_Comma(.Tokens, config)
                Case 817
                    NewObject = CreateRule_Createcolumnlist(.Tokens, config)
                Case 818
                    NewObject = CreateRule_Createcolumn(.Tokens, config)
                Case 819
                    NewObject = CreateRule_Createcolumn2(.Tokens, config)
                Case 820
                    NewObject = CreateRule_Tableconstraint_Constraint(.Tokens, config)
                Case 821
                    NewObject = CreateRule_Tableconstraint_Index(.Tokens, config)
                Case 822
                    NewObject = CreateRule_Tableconstraint(.Tokens, config)
                Case 823
                    NewObject = CreateRule_Optionalconstraintname(.Tokens, config)
                Case 824
                    NewObject = CreateRule_Optionalconstraintname2(.Tokens, config)
                Case 825
                    NewObject = CreateRule_Constraintname_Identifier(.Tokens, config)
                Case 826
                    NewObject = CreateRule_Tableconstraintdefinition(.Tokens, config)
                Case 827
                    NewObject = CreateRule_Tableconstraintdefinition2(.Tokens, config)
                Case 828
                    NewObject = CreateRule_Tableconstraintdefinition3(.Tokens, config)
                Case 829
                    NewObject = CreateRule_Tableconstraintdefinition4(.Tokens, config)
                Case 830
                    NewObject = CreateRule_Columndefinition(.Tokens, config)
                Case 831
                    NewObject = CreateRule_Createcolumndefinition(.Tokens, config)
                Case 832
                    NewObject = CreateRule_Createcolumndefinition_As(.Tokens, config)
                Case 833
                    NewObject = CreateRule_Optionaltype(.Tokens, config)
                Case 834
                    NewObject = CreateRule_Optionaltype2(.Tokens, config)
                Case 835
                    NewObject = CreateRule_Optionalconstraintlist(.Tokens, config)
                Case 836
                    NewObject = CreateRule_Optionalconstraintlist2(.Tokens, config)
                Case 837
                    NewObject = CreateRule_Constraintlist(.Tokens, config)
                Case 838
                    NewObject = CreateRule_Constraintlist2(.Tokens, config)
                Case 839
                    NewObject = CreateRule_Checkconstraint_Check_Lparen_Rparen(.Tokens, config)
                Case 840
                    NewObject = CreateRule_Columnconstraint(.Tokens, config)
                Case 841
                    NewObject = CreateRule_Columnconstraint2(.Tokens, config)
                Case 842
                    NewObject = CreateRule_Columnconstraint3(.Tokens, config)
                Case 843
                    NewObject = CreateRule_Columnconstraint4(.Tokens, config)
                Case 844
                    NewObject = CreateRule_Columnconstraint5(.Tokens, config)
                Case 845
                    NewObject = CreateRule_Columnconstraint6(.Tokens, config)
                Case 846
                    NewObject = CreateRule_Nullnotnull_Null(.Tokens, config)
                Case 847
                    NewObject = CreateRule_Nullnotnull_Not_Null(.Tokens, config)
                Case 848
                    NewObject = CreateRule_Identityconstraint_Identity(.Tokens, config)
                Case 849
                    NewObject = CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(.Tokens, config)
                Case 850
                    NewObject = CreateRule_Identityconstraint_Auto_increment(.Tokens, config)
                Case 851
                    NewObject = CreateRule_Integervalue_Minus_Integerliteral(.Tokens, config)
                Case 852
                    NewObject = CreateRule_Integervalue_Plus_Integerliteral(.Tokens, config)
                Case 853
                    NewObject = CreateRule_Integervalue_Integerliteral(.Tokens, config)
                Case 854
                    NewObject = CreateRule_Defaultconstraint_Default(.Tokens, config)
                Case 855
                    NewObject = CreateRule_Uniqueconstraint(.Tokens, config)
                Case 856
                    NewObject = CreateRule_Uniquetype_Primary_Key(.Tokens, config)
                Case 857
                    NewObject = CreateRule_Uniquetype_Unique(.Tokens, config)
                Case 858
                    NewObject = CreateRule_Uniquetype_Nonunique(.Tokens, config)
                Case 859
                    NewObject = CreateRule_Clusteredtype_Clustered(.Tokens, config)
                Case 860
                    NewObject = CreateRule_Clusteredtype_Nonclustered(.Tokens, config)
                Case 861
                    NewObject = CreateRule_Clusteredtype(.Tokens, config)
                Case 862
                    NewObject = CreateRule_Constraintcolumns_Lparen_Rparen(.Tokens, config)
                Case 863
                    NewObject = CreateRule_Constraintcolumns(.Tokens, config)
                Case 864
                    NewObject = CreateRule_Foreignconstraint_References(.Tokens, config)
                Case 865
                    NewObject = CreateRule_Defaultcolumnconstraint_For(.Tokens, config)
                Case 866
                    NewObject = CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(.Tokens, config)
                Case 867
                    NewObject = CreateRule_Optionalforeignkey(.Tokens, config)
                Case 868
                    NewObject = CreateRule_Referencedcolumns_Lparen_Rparen(.Tokens, config)
                Case 869
                    NewObject = CreateRule_Referencedcolumns(.Tokens, config)
                Case 870
                    NewObject = CreateRule_Constraintcolumnlist_Comma(.Tokens, config)
                Case 871
                    NewObject = CreateRule_Constraintcolumnlist(.Tokens, config)
                Case 872
                    NewObject = CreateRule_Constraintcolumn(.Tokens, config)
                Case 873
                    ' Cases 873 to 895 route the alter-table builders, check and nocheck options,
                    ' on-delete options, table alterations and user names. Six Tablealteration
                    ' builders sit at 886 to 891.
                    NewObject = CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(.Tokens, config)
                Case 874
                    NewObject = CreateRule_Checkornocheck_Check(.Tokens, config)
                Case 875
                    NewObject = CreateRule_Checkornocheck_Nocheck(.Tokens, config)
                Case 876
                    NewObject = CreateRule_Withcheckornocheck_With_Check(.Tokens, config)
                Case 877
                    NewObject = CreateRule_Withcheckornocheck_With_Nocheck(.Tokens, config)
                Case 878
                    NewObject = CreateRule_Withcheckornocheck(.Tokens, config)
                Case 879
                    NewObject = CreateRule_Ondelete_On_Delete(.Tokens, config)
                Case 880
                    NewObject = CreateRule_Ondelete(.Tokens, config)
                Case 881
                    NewObject = CreateRule_Ondeleteoption_Cascade(.Tokens, config)
                Case 882
                    NewObject = CreateRule_Ondeleteoption_Set_Null(.Tokens, config)
                Case 883
                    NewObject = CreateRule_Ondeleteoption_Set_Default(.Tokens, config)
                Case 884
                    NewObject = CreateRule_Ondeleteoption_Noaction(.Tokens, config)
                Case 885
                    NewObject = CreateRule_Altertablestm_Alter_Table(.Tokens, config)
                Case 886
                    NewObject = CreateRule_Tablealteration_Add(.Tokens, config)
                Case 887
                    NewObject = CreateRule_Tablealteration_Alter_Column(.Tokens, config)
                Case 888
                    NewObject = CreateRule_Tablealteration_Drop_Column(.Tokens, config)
                Case 889
                    NewObject = CreateRule_Tablealteration_Drop_Constraint(.Tokens, config)
                Case 890
                    NewObject = CreateRule_Tablealteration_Drop_Index(.Tokens, config)
                Case 891
                    NewObject = CreateRule_Tablealteration_Lparen_Rparen(.Tokens, config)
                Case 892
                    NewObject = CreateRule_Ifnotexistsorreplace_If_Not_Exists(.Tokens, config)
                Case 893
                    NewObject = CreateRule_Ifnotexistsorreplace_Or_Replace(.Tokens, config)
                Case 894
                    NewObject = CreateRule_Ifnotexistsorreplace(.Tokens, config)
                Case 895
                    NewObject = CreateRule_Username_Identifier(.Tokens, config)
                Case 896
                    ' Cases 896 to 914 cover schema creation and dropping, dynamic execution,
                    ' print, and the assert forms. Assertelse has three builders at 905 to 907.
                    NewObject = CreateRule_Createschemastm_Create_Schema(.Tokens, config)
                Case 897
                    NewObject = CreateRule_Createschemastm_Create_Schema_Authorization(.Tokens, config)
                Case 898
                    NewObject = CreateRule_Schemaname_Identifier(.Tokens, config)
                Case 899
                    NewObject = CreateRule_Dropschemastm_Drop_Schema(.Tokens, config)
                Case 900
                    NewObject = CreateRule_Executedynamicstm_Execute_Lparen_Rparen(.Tokens, config)
                Case 901
                    NewObject = CreateRule_Executedynamicsqlstm_Execute_Dynamic(.Tokens, config)
                Case 902
                    NewObject = CreateRule_Printstm_Print(.Tokens, config)
                Case 903
                    NewObject = CreateRule_Assertstm_Assert_Else(.Tokens, config)
                Case 904
                    NewObject = CreateRule_Assertstm_Assert(.Tokens, config)
                Case 905
                    NewObject = CreateRule_Assertelse(.Tokens, config)
                Case 906
                    NewObject = CreateRule_Assertelse2(.Tokens, config)
                Case 907
                    NewObject = CreateRule_Assertelse3(.Tokens, config)
                Case 908
                    NewObject = CreateRule_Assertsnowflake_Snowflake(.Tokens, config)
                Case 909
                    NewObject = CreateRule_Assertcondition(.Tokens, config)
                Case 910
                    NewObject = CreateRule_Assertcondition2(.Tokens, config)
                Case 911
                    NewObject = CreateRule_Assertpredicate(.Tokens, config)
                Case 912
                    NewObject = CreateRule_Assertexists_That_Exists(.Tokens, config)
                Case 913
                    NewObject = CreateRule_Allrows_All_Rows(.Tokens, config)
                Case 914
                    NewObject = CreateRule_Allrows(.Tokens, config)
                Case 915
                    ' Cases 915 to 952 route the index, database, use, kill, linked-server and
                    ' update-statistics builders. Databaseparametervalue takes three indices, 936
                    ' to 938.
                    NewObject = CreateRule_Optionalindexname(.Tokens, config)
                Case 916
                    NewObject = CreateRule_Optionalindexname2(.Tokens, config)
                Case 917
                    NewObject = CreateRule_Indexname_Identifier(.Tokens, config)
                Case 918
                    NewObject = CreateRule_Dropindexstm_Drop_Index_On(.Tokens, config)
                Case 919
                    NewObject = CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(.Tokens, config)
                Case 920
                    NewObject = CreateRule_Unique_Unique(.Tokens, config)
                Case 921
                    NewObject = CreateRule_Unique(.Tokens, config)
                Case 922
                    NewObject = CreateRule_Orreplace_Or_Replace(.Tokens, config)
                Case 923
                    NewObject = CreateRule_Orreplace_Or_Alter(.Tokens, config)
                Case 924
                    NewObject = CreateRule_Orreplace(.Tokens, config)
                Case 925
                    NewObject = CreateRule_Includeindexcolumns_Include_Lparen_Rparen(.Tokens, config)
                Case 926
                    NewObject = CreateRule_Includeindexcolumns(.Tokens, config)
                Case 927
                    NewObject = CreateRule_Partialindex_Where(.Tokens, config)
                Case 928
                    NewObject = CreateRule_Partialindex(.Tokens, config)
                Case 929
                    NewObject = CreateRule_Dbname_Identifier(.Tokens, config)
                Case 930
                    NewObject = CreateRule_Createdatabasestm_Create_Database(.Tokens, config)
                Case 931
                    NewObject = CreateRule_Dropdatabasestm_Drop_Database(.Tokens, config)
                Case 932
                    NewObject = CreateRule_Alterdatabasestm_Alter_Database(.Tokens, config)
                Case 933
                    NewObject = CreateRule_Databasealteration(.Tokens, config)
                Case 934
                    NewObject = CreateRule_Databasealteration_Set_Semi(.Tokens, config)
                Case 935
                    NewObject = CreateRule_Databaseparameter_Identifier(.Tokens, config)
                Case 936
                    NewObject = CreateRule_Databaseparametervalue_On(.Tokens, config)
                Case 937
                    NewObject = CreateRule_Databaseparametervalue_Off(.Tokens, config)
                Case 938
                    NewObject = CreateRule_Databaseparametervalue(.Tokens, config)
                Case 939
                    NewObject = CreateRule_Alterdatabasetermination_With(.Tokens, config)
                Case 940
                    NewObject = CreateRule_Alterdatabasetermination(.Tokens, config)
                Case 941
                    NewObject = CreateRule_Termination_No_wait(.Tokens, config)
                Case 942
                    NewObject = CreateRule_Termination_Rollback_Immediate(.Tokens, config)
                Case 943
                    NewObject = CreateRule_Usedatabasestm_Use(.Tokens, config)
                Case 944
                    NewObject = CreateRule_Killstm_Kill(.Tokens, config)
                Case 945
                    NewObject = CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(.Tokens, config)
                Case 946
                    NewObject = CreateRule_Updatestatisticsstm_Updatestatistics(.Tokens, config)
                Case 947
                    NewObject = CreateRule_Indexlist_Comma(.Tokens, config)
                Case 948
                    NewObject = CreateRule_Indexlist(.Tokens, config)
                Case 949
                    NewObject = CreateRule_Optionalindexlist_Lparen_Rparen(.Tokens, config)
                Case 950
                    NewObject = CreateRule_Optionalindexlist(.Tokens, config)
                Case 951
                    NewObject = CreateRule_Fullscanoption_Withfullscan(.Tokens, config)
                Case 952
                    NewObject = CreateRule_Fullscanoption(.Tokens, config)
                Case 953
                    ' Cases 953 to 965 cover logins, roles and users. The three Userlogin forms at
                    ' 957 to 959 each have their own builder.
                    NewObject = CreateRule_Login_Identifier(.Tokens, config)
                Case 954
                    NewObject = CreateRule_Role_Identifier(.Tokens, config)
                Case 955
                    NewObject = CreateRule_Createloginstm_Create_Login_With(.Tokens, config)
                Case 956
                    NewObject = CreateRule_Createuserstm_Create_User(.Tokens, config)
                Case 957
                    NewObject = CreateRule_Userlogin_Without_Login(.Tokens, config)
                Case 958
                    NewObject = CreateRule_Userlogin_For_Login(.Tokens, config)
                Case 959
                    NewObject = CreateRule_Userlogin_With(.Tokens, config)
                Case 960
                    NewObject = CreateRule_Asuserrole_As(.Tokens, config)
                Case 961
                    NewObject = CreateRule_Asuserrole(.Tokens, config)
                Case 962
                    NewObject = CreateRule_Alteruserstm_Alter_User_With(.Tokens, config)
                Case 963
                    NewObject = CreateRule_Dropuserstm_Drop_User(.Tokens, config)
                Case 964
                    NewObject = CreateRule_Droploginstm_Drop_Login(.Tokens, config)
                Case 965
                    NewObject = CreateRule_Alterrolestm_Alter_Role_Add_Member(.Tokens, config)
                Case 966
                    ' Cases 966 to 978 route the Line builders, four of them at 966 to 969, plus
                    ' property-name equality, line literals, object line lists and optional
                    ' strings.
                    NewObject = CreateRule_Line(.Tokens, config)
                Case 967
                    NewObject = CreateRule_Line2(.Tokens, config)
                Case 968
                    NewObject = CreateRule_Line3(.Tokens, config)
                Case 969
                    NewObject = CreateRule_Line4(.Tokens, config)
                Case 970
                    NewObject = CreateRule_Propertynameequal_Set_property_name_equal(.Tokens, config)
                Case 971
                    NewObject = CreateRule_Lineliteral(.Tokens, config)
                Case 972
                    NewObject = CreateRule_Lineliteral2(.Tokens, config)
                Case 973
                    NewObject = CreateRule_Objectlinelist(.Tokens, config)
                Case 974
                    NewObject = CreateRule_Objectlinelist2(.Tokens, config)
                Case 975
                    NewObject = CreateRule_Objectline(.Tokens, config)
                Case 976
                    NewObject = CreateRule_Objectline2(.Tokens, config)
                Case 977
                    NewObject = CreateRule_Optionalstring(.Tokens, config)
                Case 978
                    NewObject = CreateRule_Optionalstring2(.Tokens, config)
                Case 979
                    ' Cases 979 to 993 cover workflows. The three Worflowtype forms at 982 to 984
                    ' and five Workflowitem variants at 985 to 989 each reach separate methods.
                    NewObject = CreateRule_Workflow_Lparen_Rparen(.Tokens, config)
                Case 980
                    NewObject = CreateRule_Worflowname(.Tokens, config)
                Case 981
                    NewObject = CreateRule_Worflowname2(.Tokens, config)
                Case 982
                    NewObject = CreateRule_Worflowtype_Workflow(.Tokens, config)
                Case 983
                    NewObject = CreateRule_Worflowtype_Parallel(.Tokens, config)
                Case 984
                    NewObject = CreateRule_Worflowtype_Async(.Tokens, config)
                Case 985
                    NewObject = CreateRule_Workflowitem(.Tokens, config)
                Case 986
                    NewObject = CreateRule_Workflowitem_Procedure(.Tokens, config)
                Case 987
                    NewObject = CreateRule_Workflowitem2(.Tokens, config)
                Case 988
                    NewObject = CreateRule_Workflowitem3(.Tokens, config)
                Case 989
                    NewObject = CreateRule_Workflowitem_Bulk(.Tokens, config)
                Case 990
                    NewObject = CreateRule_Workflowexecparams_Lparen_Rparen(.Tokens, config)
                Case 991
                    NewObject = CreateRule_Workflowexecparams(.Tokens, config)
                Case 992
                    NewObject = CreateRule_Workflowitemlist_Comma(.Tokens, config)
                Case 993
                    NewObject = CreateRule_Workflowitemlist(.Tokens, config)
                Case 994
                    ' Cases 994 to 1004 route the Csv, with-options, option-name and
                    ' parameter-option builders.
                    NewObject = CreateRule_Csv_Csv_As(.Tokens, config)
                Case 995
                    NewObject = CreateRule_Withoptionsoptional(.Tokens, config)
                Case 996
                    NewObject = CreateRule_Withoptionsoptional2(.Tokens, config)
                Case 997
                    NewObject = CreateRule_Withoptions_With(.Tokens, config)
                Case 998
                    NewObject = CreateRule_Withoptions_With_Lparen_Rparen(.Tokens, config)
                Case 999
                    NewObject = CreateRule_Optionname_Identifier(.Tokens, config)
                Case 1000
                    NewObject = CreateRule_Optionname_Separator(.Tokens, config)
                Case 1001
                    NewObject = CreateRule_Parameteroption(.Tokens, config)
                Case 1002
                    NewObject = CreateRule_Parameteroption_Eq(.Tokens, config)
                Case 1003
                    NewObject = CreateRule_Parameteroptionlist_Comma(.Tokens, config)
                Case 1004
                    NewObject = CreateRule_Parameteroptionlist(.Tokens, config)
                Case 1005
                    ' Cases 1005 to 1011 cover export, Excel export, datasets, and the Run and Cmd
                    ' builders.
                    NewObject = CreateRule_Export_Export(.Tokens, config)
                Case 1006
                    NewObject = CreateRule_Exportexcel_Excel(.Tokens, config)
                Case 1007
                    NewObject = CreateRule_Dataset_Comma(.Tokens, config)
                Case 1008
                    NewObject = CreateRule_Dataset(.Tokens, config)
                Case 1009
                    NewObject = CreateRule_Datasettable_Lparen_Rparen(.Tokens, config)
                Case 1010
                    NewObject = CreateRule_Run_Run(.Tokens, config)
                Case 1011
                    NewObject = CreateRule_Cmd_Cmd(.Tokens, config)
                Case 1012
                    ' Cases 1012 to 1020 are the Cmdliteral builders. Integer, hex and real at
                    ' 1012 to 1014 follow the same order as the Literal builders at 17 to 19, but
                    ' the two sets then diverge: 1018 has an Identifier form that the Literal run
                    ' does not.
                    NewObject = CreateRule_Cmdliteral_Integerliteral(.Tokens, config)
                Case 1013
                    NewObject = CreateRule_Cmdliteral_Hexliteral(.Tokens, config)
                Case 1014
                    NewObject = CreateRule_Cmdliteral_Realliteral(.Tokens, config)
                Case 1015
                    NewObject = CreateRule_Cmdliteral(.Tokens, config)
                Case 1016
                    NewObject = CreateRule_Cmdliteral_Booleanliteral(.Tokens, config)
                Case 1017
                    NewObject = CreateRule_Cmdliteral_Null(.Tokens, config)
                Case 1018
                    NewObject = CreateRule_Cmdliteral_Identifier(.Tokens, config)
                Case 1019
                    NewObject = CreateRule_Cmdliterallist(.Tokens, config)
                Case 1020
                    NewObject = CreateRule_Cmdliterallist2(.Tokens, config)
                Case 1021
                    ' Cases 1021 to 1026 route the Info, element-properties and element builders
                    ' that come just before the last case.
                    NewObject = CreateRule_Info_Info(.Tokens, config)
                Case 1022
                    NewObject = CreateRule_Elementproperties_Lparen_Rparen(.Tokens, config)
                Case 1023
                    NewObject = CreateRule_Elementproperties(.Tokens, config)
                Case 1024
                    NewObject = CreateRule_Elements(.Tokens, config)
                Case 1025
                    NewObject = CreateRule_Elements2(.Tokens, config)
                Case 1026
                    NewObject = CreateRule_Element(.Tokens, config)
                Case 1027
                    ' Case 1027 is the highest index the table handles. A reduction numbered 1028
                    ' or above matches nothing and leaves NewObject as Nothing.
                    NewObject = CreateRule_Collection_Collection(.Tokens, config)
            End Select
        End With

        ' Reached after the single matching case has assigned its builder's result, or directly
        ' when nothing matched, in which case the initial Nothing is returned.
        Return NewObject
    End Function

End Class
