' Turns each reduction from the grammar-driven parser into an object by choosing a builder method
' from the reduction's rule number. CreateNewObject reads Rule.Index from the reduction and calls
' the one CreateRule_ method mapped to that number. It passes that method the reduction's Tokens
' and the same Config it was given, and returns the builder's result unchanged. The rule number is
' the only thing used to pick a builder, so the numbers must match the rule table of the grammar
' the parser is loaded with. A number with no matching arm gives Nothing. Two builders are each
' reached from two numbers (47 and 977, 518 and 979), so a change to either one affects both
' rules.
Imports Sydadex.Sql.GoldParser

Partial Friend MustInherit Class TemplateParser
    Inherits Parser

    ''' <summary>
    ''' Called once per reduction. It is Protected, so only this class and its subclasses can call
    ''' it, and because the class is MustInherit a concrete subclass must exist before it can be
    ''' used. The result is typed Object, so callers must cast it to whatever the chosen builder
    ''' produces. If TheReduction or its Rule is Nothing, reading .Rule.Index throws a
    ''' NullReferenceException before any builder runs.
    ''' </summary>
    Protected Function CreateNewObject(TheReduction As Reduction, ByVal config As Config) As Object

        ' Nothing is the fallback result. If Rule.Index matches none of the Case arms below, the
        ' Select leaves this value untouched and the method returns Nothing. For example, a
        ' reduction numbered 980 reaches no arm and gives Nothing.
        Dim NewObject As Object = Nothing

        ' The With block evaluates TheReduction once. Every .Rule and .Tokens below refers to that
        ' same reduction, so each builder receives the token list of the reduction that was
        ' selected on.
        With TheReduction

            ' The arms are matched by value, not by their position in the source. No number
            ' appears in two arms, so exactly one builder runs for each known index. For example,
            ' index 615 goes only to CreateRule_Deletestm_Delete_From with this reduction's
            ' Tokens.
            Select Case .Rule.Index
                ' Rule numbers start at 0 and run upward in the order of the grammar's rule table.
                ' Renumbering the grammar without updating these arms would send reductions to
                ' builders meant for other rules.
                Case 0
                    ' Every arm passes config through unchanged. Whatever settings a builder reads
                    ' from it are the same for all rules reduced in one parse with this config.
                    NewObject = CreateRule_Inicio(.Tokens, config)

                Case 1
                    NewObject = CreateRule_Inicio_Sydadex_deserialize(.Tokens, config)

                Case 2
                    NewObject = CreateRule_Inicio_Sydadex_deserialize_into(.Tokens, config)

                Case 3
                    NewObject = CreateRule_Inicio_Sydadex_clean_code(.Tokens, config)

                Case 4
                    NewObject = CreateRule_Programa(.Tokens, config)

                Case 5
                    NewObject = CreateRule_Programa2(.Tokens, config)

                Case 6
                    NewObject = CreateRule_Sqlstms(.Tokens, config)

                Case 7
                    NewObject = CreateRule_Sqlstms2(.Tokens, config)

                Case 8
                    NewObject = CreateRule_Deserializable(.Tokens, config)

                Case 9
                    NewObject = CreateRule_Deserializable2(.Tokens, config)

                Case 10
                    NewObject = CreateRule_Stringvalue_Stringliteral(.Tokens, config)

                Case 11
                    NewObject = CreateRule_Stringvalue_Textliteral(.Tokens, config)

                Case 12
                    NewObject = CreateRule_Textliteralvalue_Textliteral(.Tokens, config)

                Case 13
                    NewObject = CreateRule_Stringlist_Comma(.Tokens, config)

                Case 14
                    NewObject = CreateRule_Stringlist(.Tokens, config)

                Case 15
                    NewObject = CreateRule_Literal_Integerliteral(.Tokens, config)

                Case 16
                    NewObject = CreateRule_Literal_Hexliteral(.Tokens, config)

                Case 17
                    NewObject = CreateRule_Literal_Realliteral(.Tokens, config)

                Case 18
                    NewObject = CreateRule_Literal(.Tokens, config)

                Case 19
                    NewObject = CreateRule_Literal_Dateliteral(.Tokens, config)

                Case 20
                    NewObject = CreateRule_Literal_Booleanliteral(.Tokens, config)

                Case 21
                    NewObject = CreateRule_Literal_File_content(.Tokens, config)

                Case 22
                    NewObject = CreateRule_Literal_Null(.Tokens, config)

                Case 23
                    NewObject = CreateRule_Literal_Select_all(.Tokens, config)

                Case 24
                    NewObject = CreateRule_Literal_Undefined(.Tokens, config)

                Case 25
                    NewObject = CreateRule_Literal2(.Tokens, config)

                Case 26
                    NewObject = CreateRule_Negativeliteral_Minus_Integerliteral(.Tokens, config)

                Case 27
                    NewObject = CreateRule_Negativeliteral_Minus_Realliteral(.Tokens, config)

                Case 28
                    NewObject = CreateRule_Expressionliteral(.Tokens, config)

                Case 29
                    NewObject = CreateRule_Expressionliteral2(.Tokens, config)

                Case 30
                    NewObject = CreateRule_Expressionliteral_Plus(.Tokens, config)

                Case 31
                    NewObject = CreateRule_Expressionliteral3(.Tokens, config)

                Case 32
                    NewObject = CreateRule_Expressionliteraldefinition_Expression_Lparen_Rparen(.Tokens, config)

                Case 33
                    NewObject = CreateRule_Expressiondefinition(.Tokens, config)

                Case 34
                    NewObject = CreateRule_Expressiondefinition2(.Tokens, config)

                Case 35
                    NewObject = CreateRule_Expressionlistvalue_Expression_list_Lparen_Rparen(.Tokens, config)

                Case 36
                    NewObject = CreateRule_Expressionlistvalue_Lbrace_Rbrace(.Tokens, config)

                Case 37
                    NewObject = CreateRule_Value_Lparen_Rparen(.Tokens, config)

                Case 38
                    NewObject = CreateRule_Value_Lparen_Rparen2(.Tokens, config)

                Case 39
                    NewObject = CreateRule_Value(.Tokens, config)

                Case 40
                    NewObject = CreateRule_Value2(.Tokens, config)

                Case 41
                    NewObject = CreateRule_Value3(.Tokens, config)

                Case 42
                    NewObject = CreateRule_Value4(.Tokens, config)

                Case 43
                    NewObject = CreateRule_Specialvalue(.Tokens, config)

                Case 44
                    NewObject = CreateRule_Specialvalue2(.Tokens, config)

                Case 45
                    NewObject = CreateRule_Specialvalue3(.Tokens, config)

                Case 46
                    NewObject = CreateRule_Specialvalue4(.Tokens, config)

                Case 47
                    ' CreateRule_Objectliteral is also the target of index 977 near the end of
                    ' this Select. Any change to its handling of the token list affects both
                    ' rules.
                    NewObject = CreateRule_Objectliteral(.Tokens, config)

                ' SELECT *, x: all the columns and more after them.
                Case 978
                    ' This arm sits between 47 and 48 in the source, but Select Case compares
                    ' values, so its position has no effect. Only a reduction whose index is
                    ' exactly 978 reaches it.
                    NewObject = CreateRule_Columns_Times_Comma(.Tokens, config)

                ' COLLATE DEFAULT: the collation named by the keyword, as the Identifier rule reads a name.
                Case 979
                    ' Index 518 also calls CreateRule_Collationname_Identifier. That method
                    ' therefore receives the token lists of two different rules, and a change to
                    ' how it reads its tokens must suit both.
                    NewObject = CreateRule_Collationname_Identifier(.Tokens, config)

                ' Numbering resumes at 48 after the two high-numbered arms above. From here the
                ' arms run in unbroken ascending order up to 977.
                Case 48
                    NewObject = CreateRule_Objectliteral_Object_type(.Tokens, config)

                Case 49
                    NewObject = CreateRule_Objectliteral_Directory(.Tokens, config)

                Case 50
                    NewObject = CreateRule_Objectliteral_Parameter_list_Lparen_Rparen(.Tokens, config)

                Case 51
                    NewObject = CreateRule_Objectliteral_Where_Lparen_Rparen(.Tokens, config)

                Case 52
                    NewObject = CreateRule_Objectliteral2(.Tokens, config)

                Case 53
                    NewObject = CreateRule_Objectliteral3(.Tokens, config)

                Case 54
                    NewObject = CreateRule_Objectliteral4(.Tokens, config)

                Case 55
                    NewObject = CreateRule_Genericliteral(.Tokens, config)

                Case 56
                    NewObject = CreateRule_Genericliteral2(.Tokens, config)

                Case 57
                    NewObject = CreateRule_Listvalue_Lparen_Rparen(.Tokens, config)

                Case 58
                    NewObject = CreateRule_Emptyablelist(.Tokens, config)

                Case 59
                    NewObject = CreateRule_Emptyablelist2(.Tokens, config)

                Case 60
                    NewObject = CreateRule_Objecttype_Identifier(.Tokens, config)

                Case 61
                    NewObject = CreateRule_Objecttype(.Tokens, config)

                Case 62
                    NewObject = CreateRule_Reservedtypes_Snowflake(.Tokens, config)

                Case 63
                    NewObject = CreateRule_Reservedtypes_Database(.Tokens, config)

                Case 64
                    NewObject = CreateRule_Reservedtypes_Table(.Tokens, config)

                Case 65
                    NewObject = CreateRule_List(.Tokens, config)

                Case 66
                    NewObject = CreateRule_List2(.Tokens, config)

                Case 67
                    NewObject = CreateRule_List3(.Tokens, config)

                Case 68
                    NewObject = CreateRule_Literallist_Comma(.Tokens, config)

                Case 69
                    NewObject = CreateRule_Literallist(.Tokens, config)

                Case 70
                    NewObject = CreateRule_Propertyname_Identifier(.Tokens, config)

                Case 71
                    NewObject = CreateRule_Propertyname(.Tokens, config)

                Case 72
                    NewObject = CreateRule_Reservedword_To(.Tokens, config)

                Case 73
                    NewObject = CreateRule_Propertyassigment_Eq(.Tokens, config)

                Case 74
                    NewObject = CreateRule_Assigment(.Tokens, config)

                Case 75
                    NewObject = CreateRule_Assigment2(.Tokens, config)

                Case 76
                    NewObject = CreateRule_Assigmentlist_Comma(.Tokens, config)

                Case 77
                    NewObject = CreateRule_Assigmentlist(.Tokens, config)

                Case 78
                    NewObject = CreateRule_Object_Lparen_Rparen(.Tokens, config)

                Case 79
                    NewObject = CreateRule_Object(.Tokens, config)

                Case 80
                    NewObject = CreateRule_Optionalassigmentlist(.Tokens, config)

                Case 81
                    NewObject = CreateRule_Optionalassigmentlist2(.Tokens, config)

                Case 82
                    NewObject = CreateRule_Dictionary_Dictionary_Lparen_Rparen(.Tokens, config)

                Case 83
                    NewObject = CreateRule_Variableassignmentlist_Comma(.Tokens, config)

                Case 84
                    NewObject = CreateRule_Variableassignmentlist(.Tokens, config)

                Case 85
                    NewObject = CreateRule_Variableassignment_Eq(.Tokens, config)

                Case 86
                    NewObject = CreateRule_Expressionorrows(.Tokens, config)

                Case 87
                    NewObject = CreateRule_Expressionorrows2(.Tokens, config)

                Case 88
                    NewObject = CreateRule_Filelocation_Uri(.Tokens, config)

                Case 89
                    NewObject = CreateRule_Filelocation_File(.Tokens, config)

                Case 90
                    NewObject = CreateRule_Filelocationorstring(.Tokens, config)

                Case 91
                    NewObject = CreateRule_Filelocationorstring2(.Tokens, config)

                Case 92
                    NewObject = CreateRule_Typename_Identifier(.Tokens, config)

                Case 93
                    NewObject = CreateRule_Type(.Tokens, config)

                Case 94
                    NewObject = CreateRule_Type_Lparen_Integerliteral_Rparen(.Tokens, config)

                Case 95
                    NewObject = CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(.Tokens, config)

                Case 96
                    NewObject = CreateRule_Type_Lparenmaxrparen(.Tokens, config)

                Case 97
                    NewObject = CreateRule_Type2(.Tokens, config)

                Case 98
                    NewObject = CreateRule_Optionalarray_Array(.Tokens, config)

                Case 99
                    NewObject = CreateRule_Optionalarray(.Tokens, config)

                Case 100
                    NewObject = CreateRule_Taggedsqlstm(.Tokens, config)

                Case 101
                    NewObject = CreateRule_Sqlstm(.Tokens, config)

                Case 102
                    NewObject = CreateRule_Sqlstm2(.Tokens, config)

                Case 103
                    NewObject = CreateRule_Sqlstm3(.Tokens, config)

                Case 104
                    NewObject = CreateRule_Sqlstm4(.Tokens, config)

                Case 105
                    NewObject = CreateRule_Sqlstm5(.Tokens, config)

                Case 106
                    NewObject = CreateRule_Sqlstm6(.Tokens, config)

                Case 107
                    NewObject = CreateRule_Sqlstm7(.Tokens, config)

                Case 108
                    NewObject = CreateRule_Sqlstm_Semi(.Tokens, config)

                Case 109
                    NewObject = CreateRule_Declareobject_Exclam(.Tokens, config)

                Case 110
                    NewObject = CreateRule_Query(.Tokens, config)

                Case 111
                    NewObject = CreateRule_Query2(.Tokens, config)

                Case 112
                    NewObject = CreateRule_Dml(.Tokens, config)

                Case 113
                    NewObject = CreateRule_Dml2(.Tokens, config)

                Case 114
                    NewObject = CreateRule_Dml3(.Tokens, config)

                Case 115
                    NewObject = CreateRule_Dml4(.Tokens, config)

                Case 116
                    NewObject = CreateRule_Dml5(.Tokens, config)

                Case 117
                    NewObject = CreateRule_Dml6(.Tokens, config)

                Case 118
                    NewObject = CreateRule_Dml7(.Tokens, config)

                Case 119
                    NewObject = CreateRule_Dml8(.Tokens, config)

                Case 120
                    NewObject = CreateRule_Dml9(.Tokens, config)

                Case 121
                    NewObject = CreateRule_Dml10(.Tokens, config)

                Case 122
                    NewObject = CreateRule_Dml11(.Tokens, config)

                Case 123
                    NewObject = CreateRule_Dml12(.Tokens, config)

                Case 124
                    NewObject = CreateRule_Dml13(.Tokens, config)

                Case 125
                    NewObject = CreateRule_Dml14(.Tokens, config)

                Case 126
                    NewObject = CreateRule_Dml15(.Tokens, config)

                Case 127
                    NewObject = CreateRule_Dml16(.Tokens, config)

                Case 128
                    NewObject = CreateRule_Dml17(.Tokens, config)

                Case 129
                    NewObject = CreateRule_Dml18(.Tokens, config)

                Case 130
                    NewObject = CreateRule_Dml19(.Tokens, config)

                Case 131
                    NewObject = CreateRule_Development(.Tokens, config)

                Case 132
                    NewObject = CreateRule_Development2(.Tokens, config)

                Case 133
                    NewObject = CreateRule_Development3(.Tokens, config)

                Case 134
                    NewObject = CreateRule_Development4(.Tokens, config)

                Case 135
                    NewObject = CreateRule_Development5(.Tokens, config)

                Case 136
                    NewObject = CreateRule_Development6(.Tokens, config)

                Case 137
                    NewObject = CreateRule_Development7(.Tokens, config)

                Case 138
                    NewObject = CreateRule_Development8(.Tokens, config)

                Case 139
                    NewObject = CreateRule_Development9(.Tokens, config)

                Case 140
                    NewObject = CreateRule_Development10(.Tokens, config)

                Case 141
                    NewObject = CreateRule_Declarationstm(.Tokens, config)

                Case 142
                    NewObject = CreateRule_Declarationstm2(.Tokens, config)

                Case 143
                    NewObject = CreateRule_Ddl(.Tokens, config)

                Case 144
                    NewObject = CreateRule_Ddl2(.Tokens, config)

                Case 145
                    NewObject = CreateRule_Ddl3(.Tokens, config)

                Case 146
                    NewObject = CreateRule_Ddl4(.Tokens, config)

                Case 147
                    NewObject = CreateRule_Ddl5(.Tokens, config)

                Case 148
                    NewObject = CreateRule_Ddl6(.Tokens, config)

                Case 149
                    NewObject = CreateRule_Ddl7(.Tokens, config)

                Case 150
                    NewObject = CreateRule_Ddl8(.Tokens, config)

                Case 151
                    NewObject = CreateRule_Ddl9(.Tokens, config)

                Case 152
                    NewObject = CreateRule_Ddl10(.Tokens, config)

                Case 153
                    NewObject = CreateRule_Ddl11(.Tokens, config)

                Case 154
                    NewObject = CreateRule_Ddl12(.Tokens, config)

                Case 155
                    NewObject = CreateRule_Createstm(.Tokens, config)

                Case 156
                    NewObject = CreateRule_Createstm2(.Tokens, config)

                Case 157
                    NewObject = CreateRule_Createstm3(.Tokens, config)

                Case 158
                    NewObject = CreateRule_Createstm4(.Tokens, config)

                Case 159
                    NewObject = CreateRule_Createstm5(.Tokens, config)

                Case 160
                    NewObject = CreateRule_Createstm6(.Tokens, config)

                Case 161
                    NewObject = CreateRule_Createstm7(.Tokens, config)

                Case 162
                    NewObject = CreateRule_Createstm8(.Tokens, config)

                Case 163
                    NewObject = CreateRule_Createstm9(.Tokens, config)

                Case 164
                    NewObject = CreateRule_Dmlorddl(.Tokens, config)

                Case 165
                    NewObject = CreateRule_Dmlorddl2(.Tokens, config)

                Case 166
                    NewObject = CreateRule_Dmlorddl3(.Tokens, config)

                Case 167
                    NewObject = CreateRule_Freesqlstm_Sql(.Tokens, config)

                Case 168
                    NewObject = CreateRule_Beginstm_Begin_End(.Tokens, config)

                Case 169
                    NewObject = CreateRule_Begintrystm_Begin_Try_End(.Tokens, config)

                Case 170
                    NewObject = CreateRule_Optionalcatch_Begincatch_End(.Tokens, config)

                Case 171
                    NewObject = CreateRule_Optionalcatch(.Tokens, config)

                Case 172
                    NewObject = CreateRule_Try_Try(.Tokens, config)

                Case 173
                    NewObject = CreateRule_Try(.Tokens, config)

                Case 174
                    NewObject = CreateRule_Catch_Catch(.Tokens, config)

                Case 175
                    NewObject = CreateRule_Catch(.Tokens, config)

                Case 176
                    NewObject = CreateRule_Starttransactionstm_Start_Transaction(.Tokens, config)

                Case 177
                    NewObject = CreateRule_Starttransactionstm_Begin_Transaction(.Tokens, config)

                Case 178
                    NewObject = CreateRule_Commitstm_Commit(.Tokens, config)

                Case 179
                    NewObject = CreateRule_Rollbackstm_Rollback(.Tokens, config)

                Case 180
                    NewObject = CreateRule_Transaction_Transaction(.Tokens, config)

                Case 181
                    NewObject = CreateRule_Transaction(.Tokens, config)

                Case 182
                    NewObject = CreateRule_Throwstm_Throw(.Tokens, config)

                Case 183
                    NewObject = CreateRule_Raisestm_Raiserror_Lparen_Rparen(.Tokens, config)

                Case 184
                    NewObject = CreateRule_Throwargument(.Tokens, config)

                Case 185
                    NewObject = CreateRule_Throwargument2(.Tokens, config)

                Case 186
                    NewObject = CreateRule_Unionstm(.Tokens, config)

                Case 187
                    NewObject = CreateRule_Unionstm2(.Tokens, config)

                Case 188
                    NewObject = CreateRule_Union_Union_All(.Tokens, config)

                Case 189
                    NewObject = CreateRule_Union_Union(.Tokens, config)

                Case 190
                    NewObject = CreateRule_Selectstm_Select(.Tokens, config)

                Case 191
                    NewObject = CreateRule_Selectstm_Select_Semi(.Tokens, config)

                Case 192
                    NewObject = CreateRule_Selectstm(.Tokens, config)

                Case 193
                    NewObject = CreateRule_Selectstm_Select2(.Tokens, config)

                Case 194
                    NewObject = CreateRule_Selectstm_Select_Where(.Tokens, config)

                Case 195
                    NewObject = CreateRule_Fromclause_From_Database(.Tokens, config)

                Case 196
                    NewObject = CreateRule_Fromclause_From_Schema(.Tokens, config)

                Case 197
                    NewObject = CreateRule_Fromclause_From(.Tokens, config)

                Case 198
                    NewObject = CreateRule_Fromclause_From2(.Tokens, config)

                Case 199
                    NewObject = CreateRule_Optionaldatabasename(.Tokens, config)

                Case 200
                    NewObject = CreateRule_Optionaldatabasename2(.Tokens, config)

                Case 201
                    NewObject = CreateRule_Optionaldatabasename3(.Tokens, config)

                Case 202
                    NewObject = CreateRule_Customselect(.Tokens, config)

                Case 203
                    NewObject = CreateRule_Customselect2(.Tokens, config)

                Case 204
                    NewObject = CreateRule_Customselect3(.Tokens, config)

                Case 205
                    NewObject = CreateRule_Customselect4(.Tokens, config)

                Case 206
                    NewObject = CreateRule_Customselect5(.Tokens, config)

                Case 207
                    NewObject = CreateRule_Customselect6(.Tokens, config)

                Case 208
                    NewObject = CreateRule_Customselect7(.Tokens, config)

                Case 209
                    NewObject = CreateRule_Selectcustomization_Lparen_Rparen(.Tokens, config)

                Case 210
                    NewObject = CreateRule_Cutomizationname_Cronodollarfilesqlcontent(.Tokens, config)

                Case 211
                    NewObject = CreateRule_Cutomizationname_Cronodollarassertions(.Tokens, config)

                Case 212
                    NewObject = CreateRule_Cutomizationname_Cronodollarfilesystem(.Tokens, config)

                Case 213
                    NewObject = CreateRule_Columns_Times(.Tokens, config)

                Case 214
                    NewObject = CreateRule_Columns(.Tokens, config)

                Case 215
                    NewObject = CreateRule_Tag_Ltlt_Gtgt(.Tokens, config)

                Case 216
                    NewObject = CreateRule_Tag(.Tokens, config)

                Case 217
                    NewObject = CreateRule_Columnnamelist_Comma(.Tokens, config)

                Case 218
                    NewObject = CreateRule_Columnnamelist(.Tokens, config)

                Case 219
                    NewObject = CreateRule_Columnname_Identifier(.Tokens, config)

                Case 220
                    NewObject = CreateRule_Columnlist_Comma(.Tokens, config)

                Case 221
                    NewObject = CreateRule_Columnlist(.Tokens, config)

                Case 222
                    NewObject = CreateRule_Columnalias(.Tokens, config)

                Case 223
                    NewObject = CreateRule_Columnalias2(.Tokens, config)

                Case 224
                    NewObject = CreateRule_Column(.Tokens, config)

                Case 225
                    NewObject = CreateRule_Column_Calculate(.Tokens, config)

                Case 226
                    NewObject = CreateRule_Column_Computed(.Tokens, config)

                Case 227
                    NewObject = CreateRule_Column_Idendifier(.Tokens, config)

                Case 228
                    NewObject = CreateRule_Column_Eq(.Tokens, config)

                Case 229
                    NewObject = CreateRule_Column2(.Tokens, config)

                Case 230
                    NewObject = CreateRule_Simplecolumn(.Tokens, config)

                Case 231
                    NewObject = CreateRule_Simplecolumnproperties(.Tokens, config)

                Case 232
                    NewObject = CreateRule_Simplecolumnlist_Comma(.Tokens, config)

                Case 233
                    NewObject = CreateRule_Simplecolumnlist(.Tokens, config)

                Case 234
                    NewObject = CreateRule_Columnproperties(.Tokens, config)

                Case 235
                    NewObject = CreateRule_Bundle_Bundle(.Tokens, config)

                Case 236
                    NewObject = CreateRule_Bundle(.Tokens, config)

                Case 237
                    NewObject = CreateRule_Bundletype_None(.Tokens, config)

                Case 238
                    NewObject = CreateRule_Bundletype_Remove(.Tokens, config)

                Case 239
                    NewObject = CreateRule_Bundletype_Function_Identifier(.Tokens, config)

                Case 240
                    NewObject = CreateRule_Bundletype_Calculate(.Tokens, config)

                Case 241
                    NewObject = CreateRule_Bundletype(.Tokens, config)

                Case 242
                    NewObject = CreateRule_Nomerge_Nominusmerge(.Tokens, config)

                Case 243
                    NewObject = CreateRule_Nomerge(.Tokens, config)

                Case 244
                    NewObject = CreateRule_Defaultcombinevalue_Defaultminusvalue(.Tokens, config)

                Case 245
                    NewObject = CreateRule_Defaultcombinevalue(.Tokens, config)

                Case 246
                    NewObject = CreateRule_Columnassigmentlist_Comma(.Tokens, config)

                Case 247
                    NewObject = CreateRule_Columnassigmentlist(.Tokens, config)

                Case 248
                    NewObject = CreateRule_Columnassigment_Eq(.Tokens, config)

                Case 249
                    NewObject = CreateRule_Restriction_All(.Tokens, config)

                Case 250
                    NewObject = CreateRule_Restriction_Distinct(.Tokens, config)

                Case 251
                    NewObject = CreateRule_Restriction(.Tokens, config)

                Case 252
                    NewObject = CreateRule_Top(.Tokens, config)

                Case 253
                    NewObject = CreateRule_Top2(.Tokens, config)

                Case 254
                    NewObject = CreateRule_Topargument(.Tokens, config)

                Case 255
                    NewObject = CreateRule_Topargument2(.Tokens, config)

                Case 256
                    NewObject = CreateRule_Topargument3(.Tokens, config)

                Case 257
                    NewObject = CreateRule_Topargument4(.Tokens, config)

                Case 258
                    NewObject = CreateRule_Topargument5(.Tokens, config)

                Case 259
                    NewObject = CreateRule_Rown_Row_Integerliteral(.Tokens, config)

                Case 260
                    NewObject = CreateRule_Skipn_Skip_Integerliteral(.Tokens, config)

                Case 261
                    NewObject = CreateRule_Topn_Top_Integerliteral(.Tokens, config)

                Case 262
                    NewObject = CreateRule_Duplicates_Duplicates(.Tokens, config)

                Case 263
                    NewObject = CreateRule_Only_Only(.Tokens, config)

                Case 264
                    NewObject = CreateRule_Only(.Tokens, config)

                Case 265
                    NewObject = CreateRule_Percent_Percent(.Tokens, config)

                Case 266
                    NewObject = CreateRule_Percent(.Tokens, config)

                Case 267
                    NewObject = CreateRule_Topover(.Tokens, config)

                Case 268
                    NewObject = CreateRule_Comparestm_Compare(.Tokens, config)

                Case 269
                    NewObject = CreateRule_Combinestm_Combine(.Tokens, config)

                Case 270
                    NewObject = CreateRule_Combineby_By(.Tokens, config)

                Case 271
                    NewObject = CreateRule_Combineby(.Tokens, config)

                Case 272
                    NewObject = CreateRule_Calculatecombine_Calculate(.Tokens, config)

                Case 273
                    NewObject = CreateRule_Calculatecombine(.Tokens, config)

                Case 274
                    NewObject = CreateRule_Combineoptions_With(.Tokens, config)

                Case 275
                    NewObject = CreateRule_Combineoptions(.Tokens, config)

                Case 276
                    NewObject = CreateRule_Combineoptionjointype_Left_Join(.Tokens, config)

                Case 277
                    NewObject = CreateRule_Combineoptionjointype_Full_Join(.Tokens, config)

                Case 278
                    NewObject = CreateRule_Combineoptionjointype_Inner_Join(.Tokens, config)

                Case 279
                    NewObject = CreateRule_Combineoptionjointype_Union_All(.Tokens, config)

                Case 280
                    NewObject = CreateRule_Rows_Rows_Lparen_Rparen(.Tokens, config)

                Case 281
                    NewObject = CreateRule_Rows_Column(.Tokens, config)

                Case 282
                    NewObject = CreateRule_Rows_Row(.Tokens, config)

                Case 283
                    NewObject = CreateRule_Celllist_Comma(.Tokens, config)

                Case 284
                    NewObject = CreateRule_Celllist(.Tokens, config)

                Case 285
                    NewObject = CreateRule_Row_Lparen_Rparen(.Tokens, config)

                Case 286
                    NewObject = CreateRule_Rowlist(.Tokens, config)

                Case 287
                    NewObject = CreateRule_Rowlist2(.Tokens, config)

                Case 288
                    NewObject = CreateRule_Optionalcomma_Comma(.Tokens, config)

                Case 289
                    NewObject = CreateRule_Optionalcomma(.Tokens, config)

                Case 290
                    NewObject = CreateRule_Cell(.Tokens, config)

                Case 291
                    NewObject = CreateRule_Cell_Eq(.Tokens, config)

                Case 292
                    NewObject = CreateRule_Cell2(.Tokens, config)

                Case 293
                    NewObject = CreateRule_Selectintegers_Integers_Between_And(.Tokens, config)

                Case 294
                    NewObject = CreateRule_Selectfile_File(.Tokens, config)

                Case 295
                    NewObject = CreateRule_Withcolumnnames_With_Column_Names(.Tokens, config)

                Case 296
                    NewObject = CreateRule_Withcolumnnames(.Tokens, config)

                Case 297
                    NewObject = CreateRule_Separator_Separator(.Tokens, config)

                Case 298
                    NewObject = CreateRule_Separator(.Tokens, config)

                Case 299
                    NewObject = CreateRule_Filecolumns_Columns_Lparen_Rparen(.Tokens, config)

                Case 300
                    NewObject = CreateRule_Filecolumns(.Tokens, config)

                Case 301
                    NewObject = CreateRule_Filecolumnlist_Comma(.Tokens, config)

                Case 302
                    NewObject = CreateRule_Filecolumnlist(.Tokens, config)

                Case 303
                    NewObject = CreateRule_Filecolumn(.Tokens, config)

                Case 304
                    NewObject = CreateRule_Filecolumn2(.Tokens, config)

                Case 305
                    NewObject = CreateRule_Selectinformation_Information_In(.Tokens, config)

                Case 306
                    NewObject = CreateRule_Informationtype_Tables(.Tokens, config)

                Case 307
                    NewObject = CreateRule_Informationtype_Columns(.Tokens, config)

                Case 308
                    NewObject = CreateRule_Informationtype_Routines(.Tokens, config)

                Case 309
                    NewObject = CreateRule_Informationtype_Statements(.Tokens, config)

                Case 310
                    NewObject = CreateRule_File(.Tokens, config)

                Case 311
                    NewObject = CreateRule_Fileid_File(.Tokens, config)

                Case 312
                    NewObject = CreateRule_Selectdifferences_Differences_Lparen_Rparen(.Tokens, config)

                Case 313
                    NewObject = CreateRule_Differencesoptions_With_All(.Tokens, config)

                Case 314
                    NewObject = CreateRule_Differencesoptions(.Tokens, config)

                Case 315
                    NewObject = CreateRule_Withstm_With(.Tokens, config)

                Case 316
                    NewObject = CreateRule_Withstm(.Tokens, config)

                Case 317
                    NewObject = CreateRule_Withlist(.Tokens, config)

                Case 318
                    NewObject = CreateRule_Withlist2(.Tokens, config)

                Case 319
                    NewObject = CreateRule_Withitem_Lparen_Rparen(.Tokens, config)

                Case 320
                    NewObject = CreateRule_Withitem_Lparen_Rparen2(.Tokens, config)

                Case 321
                    NewObject = CreateRule_Selecttable(.Tokens, config)

                Case 322
                    NewObject = CreateRule_Tabletype_Table(.Tokens, config)

                Case 323
                    NewObject = CreateRule_Tabletype_View(.Tokens, config)

                Case 324
                    NewObject = CreateRule_Tablenamefields_Lparen_Rparen(.Tokens, config)

                Case 325
                    NewObject = CreateRule_Tablenamefields(.Tokens, config)

                Case 326
                    NewObject = CreateRule_Databasename_Identifier(.Tokens, config)

                Case 327
                    NewObject = CreateRule_Tablename_Identifier(.Tokens, config)

                Case 328
                    NewObject = CreateRule_Materialize_Materialize(.Tokens, config)

                Case 329
                    NewObject = CreateRule_Materialize(.Tokens, config)

                Case 330
                    NewObject = CreateRule_Materializeinto_Into(.Tokens, config)

                Case 331
                    NewObject = CreateRule_Materializeinto(.Tokens, config)

                Case 332
                    NewObject = CreateRule_Tablealias(.Tokens, config)

                Case 333
                    NewObject = CreateRule_Tablealias2(.Tokens, config)

                Case 334
                    NewObject = CreateRule_Tablealiasname_Identifier(.Tokens, config)

                Case 335
                    NewObject = CreateRule_Optionaltablealiasname(.Tokens, config)

                Case 336
                    NewObject = CreateRule_Optionaltablealiasname2(.Tokens, config)

                Case 337
                    NewObject = CreateRule_Tablenamelist_Comma(.Tokens, config)

                Case 338
                    NewObject = CreateRule_Tablenamelist(.Tokens, config)

                Case 339
                    NewObject = CreateRule_Fromtablelist_Comma(.Tokens, config)

                Case 340
                    NewObject = CreateRule_Fromtablelist(.Tokens, config)

                Case 341
                    NewObject = CreateRule_Tablenameasalias(.Tokens, config)

                Case 342
                    NewObject = CreateRule_Emptyableexpressionlist(.Tokens, config)

                Case 343
                    NewObject = CreateRule_Emptyableexpressionlist2(.Tokens, config)

                Case 344
                    NewObject = CreateRule_Expressionlistoptional_Lparen_Rparen(.Tokens, config)

                Case 345
                    NewObject = CreateRule_Expressionlistoptional(.Tokens, config)

                Case 346
                    NewObject = CreateRule_Fromtable(.Tokens, config)

                Case 347
                    NewObject = CreateRule_Resultset(.Tokens, config)

                Case 348
                    NewObject = CreateRule_Resultset_Lparen_Rparen(.Tokens, config)

                Case 349
                    NewObject = CreateRule_Resultset2(.Tokens, config)

                Case 350
                    NewObject = CreateRule_Resultset_Openrowset_Lparen_Rparen(.Tokens, config)

                Case 351
                    NewObject = CreateRule_Resultset_Union_Lparen_Rparen(.Tokens, config)

                Case 352
                    NewObject = CreateRule_Subquery(.Tokens, config)

                Case 353
                    NewObject = CreateRule_Subquery2(.Tokens, config)

                Case 354
                    NewObject = CreateRule_Subquery3(.Tokens, config)

                Case 355
                    NewObject = CreateRule_Tablefilter_Filter_Lparen_Rparen(.Tokens, config)

                Case 356
                    NewObject = CreateRule_Tablefilter(.Tokens, config)

                Case 357
                    NewObject = CreateRule_Tablecolumns_Columns_Lparen_Rparen(.Tokens, config)

                Case 358
                    NewObject = CreateRule_Tablecolumns(.Tokens, config)

                Case 359
                    NewObject = CreateRule_Optionaladd_Add(.Tokens, config)

                Case 360
                    NewObject = CreateRule_Optionaladd(.Tokens, config)

                Case 361
                    NewObject = CreateRule_Joinlist(.Tokens, config)

                Case 362
                    NewObject = CreateRule_Joinlist2(.Tokens, config)

                Case 363
                    NewObject = CreateRule_Optionaljoinlist(.Tokens, config)

                Case 364
                    NewObject = CreateRule_Optionaljoinlist2(.Tokens, config)

                Case 365
                    NewObject = CreateRule_Join_Join(.Tokens, config)

                Case 366
                    NewObject = CreateRule_Join_Cross_Join(.Tokens, config)

                Case 367
                    NewObject = CreateRule_Join_Cross_Apply(.Tokens, config)

                Case 368
                    NewObject = CreateRule_Join_Outer_Apply(.Tokens, config)

                Case 369
                    NewObject = CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(.Tokens, config)

                Case 370
                    NewObject = CreateRule_On_On(.Tokens, config)

                Case 371
                    NewObject = CreateRule_On_Using(.Tokens, config)

                Case 372
                    NewObject = CreateRule_Usingdefinition(.Tokens, config)

                Case 373
                    NewObject = CreateRule_Usingdefinition_Lparen_Rparen(.Tokens, config)

                Case 374
                    NewObject = CreateRule_Optionaland_And(.Tokens, config)

                Case 375
                    NewObject = CreateRule_Optionaland(.Tokens, config)

                Case 376
                    NewObject = CreateRule_Columnandaliaslist_Comma(.Tokens, config)

                Case 377
                    NewObject = CreateRule_Columnandaliaslist(.Tokens, config)

                Case 378
                    NewObject = CreateRule_Columnandalias(.Tokens, config)

                Case 379
                    NewObject = CreateRule_Optionalcolumnname(.Tokens, config)

                Case 380
                    NewObject = CreateRule_Optionalcolumnname2(.Tokens, config)

                Case 381
                    NewObject = CreateRule_Checksnowflake_Check_Snowflake(.Tokens, config)

                Case 382
                    NewObject = CreateRule_Checksnowflake(.Tokens, config)

                Case 383
                    NewObject = CreateRule_Checksnowflakelimit_Limit_Integerliteral(.Tokens, config)

                Case 384
                    NewObject = CreateRule_Checksnowflakelimit(.Tokens, config)

                Case 385
                    NewObject = CreateRule_Whenpredicate_When(.Tokens, config)

                Case 386
                    NewObject = CreateRule_Whenpredicate(.Tokens, config)

                Case 387
                    NewObject = CreateRule_Jointype_Inner(.Tokens, config)

                Case 388
                    NewObject = CreateRule_Jointype_Left(.Tokens, config)

                Case 389
                    NewObject = CreateRule_Jointype_Right(.Tokens, config)

                Case 390
                    NewObject = CreateRule_Jointype_Full(.Tokens, config)

                Case 391
                    NewObject = CreateRule_Jointype_Anti(.Tokens, config)

                Case 392
                    NewObject = CreateRule_Jointype_Semi(.Tokens, config)

                Case 393
                    NewObject = CreateRule_Remote_Remote(.Tokens, config)

                Case 394
                    NewObject = CreateRule_Remote(.Tokens, config)

                Case 395
                    NewObject = CreateRule_Outer_Outer(.Tokens, config)

                Case 396
                    NewObject = CreateRule_Outer(.Tokens, config)

                Case 397
                    NewObject = CreateRule_Joinsubtype_Multi(.Tokens, config)

                Case 398
                    NewObject = CreateRule_Joinsubtype_Lookup(.Tokens, config)

                Case 399
                    NewObject = CreateRule_Joinsubtype_Filter(.Tokens, config)

                Case 400
                    NewObject = CreateRule_Joinsubtype(.Tokens, config)

                Case 401
                    NewObject = CreateRule_Whereclause_Where(.Tokens, config)

                Case 402
                    NewObject = CreateRule_Whereclause(.Tokens, config)

                Case 403
                    NewObject = CreateRule_Groupclause_Group_By(.Tokens, config)

                Case 404
                    NewObject = CreateRule_Groupclause_Group_By_All(.Tokens, config)

                Case 405
                    NewObject = CreateRule_Groupclause(.Tokens, config)

                Case 406
                    NewObject = CreateRule_Orderclause_Order_By(.Tokens, config)

                Case 407
                    NewObject = CreateRule_Orderclause(.Tokens, config)

                Case 408
                    NewObject = CreateRule_Orderlist_Comma(.Tokens, config)

                Case 409
                    NewObject = CreateRule_Orderlist(.Tokens, config)

                Case 410
                    NewObject = CreateRule_Orderitem(.Tokens, config)

                Case 411
                    NewObject = CreateRule_Orderitem_All(.Tokens, config)

                Case 412
                    NewObject = CreateRule_Sorttype_Asc(.Tokens, config)

                Case 413
                    NewObject = CreateRule_Sorttype_Desc(.Tokens, config)

                Case 414
                    NewObject = CreateRule_Sorttype(.Tokens, config)

                Case 415
                    NewObject = CreateRule_Havingclause_Having(.Tokens, config)

                Case 416
                    NewObject = CreateRule_Havingclause(.Tokens, config)

                Case 417
                    NewObject = CreateRule_Qualifyclause_Qualify(.Tokens, config)

                Case 418
                    NewObject = CreateRule_Qualifyclause(.Tokens, config)

                Case 419
                    NewObject = CreateRule_Expressionorpredicate_And(.Tokens, config)

                Case 420
                    NewObject = CreateRule_Expressionorpredicate_Or(.Tokens, config)

                Case 421
                    NewObject = CreateRule_Expressionorpredicate(.Tokens, config)

                Case 422
                    NewObject = CreateRule_Predicatelistadvanced(.Tokens, config)

                Case 423
                    NewObject = CreateRule_Predicateadvanced_Eq(.Tokens, config)

                Case 424
                    NewObject = CreateRule_Predicateadvanced_Lt(.Tokens, config)

                Case 425
                    NewObject = CreateRule_Predicateadvanced_Lteq(.Tokens, config)

                Case 426
                    NewObject = CreateRule_Predicateadvanced_Gt(.Tokens, config)

                Case 427
                    NewObject = CreateRule_Predicateadvanced_Gteq(.Tokens, config)

                Case 428
                    NewObject = CreateRule_Predicateadvanced_Ltgt(.Tokens, config)

                Case 429
                    NewObject = CreateRule_Predicateadvanced_Exclameq(.Tokens, config)

                Case 430
                    NewObject = CreateRule_Predicateadvanced_Ends_With(.Tokens, config)

                Case 431
                    NewObject = CreateRule_Predicateadvanced_Starts_With(.Tokens, config)

                Case 432
                    NewObject = CreateRule_Predicateadvanced_Contains(.Tokens, config)

                Case 433
                    NewObject = CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(.Tokens, config)

                Case 434
                    NewObject = CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(.Tokens, config)

                Case 435
                    NewObject = CreateRule_Predicateadvanced_Contains_Lparen_Rparen(.Tokens, config)

                Case 436
                    NewObject = CreateRule_Predicateadvanced_Like(.Tokens, config)

                Case 437
                    NewObject = CreateRule_Predicateadvanced_Between_And(.Tokens, config)

                Case 438
                    NewObject = CreateRule_Predicateadvanced_Is_Null(.Tokens, config)

                Case 439
                    NewObject = CreateRule_Predicateadvanced_Is_Undefined(.Tokens, config)

                Case 440
                    NewObject = CreateRule_Predicateadvanced_Is_Select_all(.Tokens, config)

                Case 441
                    NewObject = CreateRule_Predicateadvanced_In_Lparen_Rparen(.Tokens, config)

                Case 442
                    NewObject = CreateRule_Predicateadvanced_In(.Tokens, config)

                Case 443
                    NewObject = CreateRule_Predicateadvanced_In_Lparen_Rparen2(.Tokens, config)

                Case 444
                    NewObject = CreateRule_Predicateadvanced_That_Lparen_Rparen(.Tokens, config)

                Case 445
                    NewObject = CreateRule_Predicateadvanced_Exists_Lparen_Rparen(.Tokens, config)

                Case 446
                    NewObject = CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(.Tokens, config)

                Case 447
                    NewObject = CreateRule_Predicateadvanced_Is_Distinct_From(.Tokens, config)

                Case 448
                    NewObject = CreateRule_Predicateadvanced(.Tokens, config)

                Case 449
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Lt(.Tokens, config)

                Case 450
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Lteq(.Tokens, config)

                Case 451
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Eq(.Tokens, config)

                Case 452
                    NewObject = CreateRule_Optionaladditionallimitadvanced(.Tokens, config)

                Case 453
                    NewObject = CreateRule_Exclusiveoptional_Exclusive(.Tokens, config)

                Case 454
                    NewObject = CreateRule_Exclusiveoptional(.Tokens, config)

                Case 455
                    NewObject = CreateRule_Expressionadvanced_Plus(.Tokens, config)

                Case 456
                    NewObject = CreateRule_Expressionadvanced_Minus(.Tokens, config)

                Case 457
                    NewObject = CreateRule_Expressionadvanced(.Tokens, config)

                Case 458
                    NewObject = CreateRule_Multexpressionadvanced_Times(.Tokens, config)

                Case 459
                    NewObject = CreateRule_Multexpressionadvanced_Div(.Tokens, config)

                Case 460
                    NewObject = CreateRule_Multexpressionadvanced_Percent(.Tokens, config)

                Case 461
                    NewObject = CreateRule_Multexpressionadvanced(.Tokens, config)

                Case 462
                    NewObject = CreateRule_Unaryexpadvanced_Minus(.Tokens, config)

                Case 463
                    NewObject = CreateRule_Unaryexpadvanced_Plus(.Tokens, config)

                Case 464
                    NewObject = CreateRule_Unaryexpadvanced_Tilde(.Tokens, config)

                Case 465
                    NewObject = CreateRule_Unaryexpadvanced(.Tokens, config)

                Case 466
                    NewObject = CreateRule_Predicateconcat_And(.Tokens, config)

                Case 467
                    NewObject = CreateRule_Predicateconcat_Or(.Tokens, config)

                Case 468
                    NewObject = CreateRule_Predicateconcat(.Tokens, config)

                Case 469
                    NewObject = CreateRule_Not_Not(.Tokens, config)

                Case 470
                    NewObject = CreateRule_Not(.Tokens, config)

                Case 471
                    NewObject = CreateRule_Predicate_Eq(.Tokens, config)

                Case 472
                    NewObject = CreateRule_Predicate_Lt(.Tokens, config)

                Case 473
                    NewObject = CreateRule_Predicate_Lteq(.Tokens, config)

                Case 474
                    NewObject = CreateRule_Predicate_Gt(.Tokens, config)

                Case 475
                    NewObject = CreateRule_Predicate_Gteq(.Tokens, config)

                Case 476
                    NewObject = CreateRule_Predicate_Ltgt(.Tokens, config)

                Case 477
                    NewObject = CreateRule_Predicate_Exclameq(.Tokens, config)

                Case 478
                    NewObject = CreateRule_Predicate_Ends_With(.Tokens, config)

                Case 479
                    NewObject = CreateRule_Predicate_Starts_With(.Tokens, config)

                Case 480
                    NewObject = CreateRule_Predicate_Contains(.Tokens, config)

                Case 481
                    NewObject = CreateRule_Predicate_Ends_With_Lparen_Rparen(.Tokens, config)

                Case 482
                    NewObject = CreateRule_Predicate_Starts_With_Lparen_Rparen(.Tokens, config)

                Case 483
                    NewObject = CreateRule_Predicate_Contains_Lparen_Rparen(.Tokens, config)

                Case 484
                    NewObject = CreateRule_Predicate_Like(.Tokens, config)

                Case 485
                    NewObject = CreateRule_Predicate_Between_And(.Tokens, config)

                Case 486
                    NewObject = CreateRule_Predicate_Is_Null(.Tokens, config)

                Case 487
                    NewObject = CreateRule_Predicate_Is_Undefined(.Tokens, config)

                Case 488
                    NewObject = CreateRule_Predicate_Is_Select_all(.Tokens, config)

                Case 489
                    NewObject = CreateRule_Predicate_In_Lparen_Rparen(.Tokens, config)

                Case 490
                    NewObject = CreateRule_Predicate_In(.Tokens, config)

                Case 491
                    NewObject = CreateRule_Predicate_In_Lparen_Rparen2(.Tokens, config)

                Case 492
                    NewObject = CreateRule_Predicate_That_Lparen_Rparen(.Tokens, config)

                Case 493
                    NewObject = CreateRule_Predicate_Exists_Lparen_Rparen(.Tokens, config)

                Case 494
                    NewObject = CreateRule_Predicate_Is_Distinct_From(.Tokens, config)

                Case 495
                    NewObject = CreateRule_Predicate(.Tokens, config)

                Case 496
                    NewObject = CreateRule_Optionaladditionallimit_Lt(.Tokens, config)

                Case 497
                    NewObject = CreateRule_Optionaladditionallimit_Lteq(.Tokens, config)

                Case 498
                    NewObject = CreateRule_Optionaladditionallimit_Eq(.Tokens, config)

                Case 499
                    NewObject = CreateRule_Optionaladditionallimit(.Tokens, config)

                Case 500
                    NewObject = CreateRule_Thatsubquery(.Tokens, config)

                Case 501
                    NewObject = CreateRule_Thatsubquery2(.Tokens, config)

                Case 502
                    NewObject = CreateRule_Expressionlist_Comma(.Tokens, config)

                Case 503
                    NewObject = CreateRule_Expressionlist(.Tokens, config)

                Case 504
                    NewObject = CreateRule_Expression_Plus(.Tokens, config)

                Case 505
                    NewObject = CreateRule_Expression_Minus(.Tokens, config)

                Case 506
                    NewObject = CreateRule_Expression(.Tokens, config)

                Case 507
                    NewObject = CreateRule_Multexpression_Times(.Tokens, config)

                Case 508
                    NewObject = CreateRule_Multexpression_Div(.Tokens, config)

                Case 509
                    NewObject = CreateRule_Multexpression_Percent(.Tokens, config)

                Case 510
                    NewObject = CreateRule_Multexpression(.Tokens, config)

                Case 511
                    NewObject = CreateRule_Unaryexp_Minus(.Tokens, config)

                Case 512
                    NewObject = CreateRule_Unaryexp_Plus(.Tokens, config)

                Case 513
                    NewObject = CreateRule_Unaryexp_Tilde(.Tokens, config)

                Case 514
                    NewObject = CreateRule_Unaryexp(.Tokens, config)

                Case 515
                    NewObject = CreateRule_Collation_Collate(.Tokens, config)

                Case 516
                    NewObject = CreateRule_Optionalcollation(.Tokens, config)

                Case 517
                    NewObject = CreateRule_Optionalcollation2(.Tokens, config)

                Case 518
                    ' The same builder is reached from index 979 near the top of this Select. Keep
                    ' the two rules in mind together when changing it.
                    NewObject = CreateRule_Collationname_Identifier(.Tokens, config)

                Case 519
                    NewObject = CreateRule_Columnfilterclause_Where_Lparen_Rparen(.Tokens, config)

                Case 520
                    NewObject = CreateRule_Columnfilterclause_Case_Lparen_Rparen(.Tokens, config)

                Case 521
                    NewObject = CreateRule_Columnfilterclause_Filter_Lparen_Rparen(.Tokens, config)

                Case 522
                    NewObject = CreateRule_Columnfilterclause(.Tokens, config)

                Case 523
                    NewObject = CreateRule_Additionaltable_Using_Lparen_Rparen(.Tokens, config)

                Case 524
                    NewObject = CreateRule_Additionaltable(.Tokens, config)

                Case 525
                    NewObject = CreateRule_Emptyableexpressionorpredicatelist(.Tokens, config)

                Case 526
                    NewObject = CreateRule_Emptyableexpressionorpredicatelist2(.Tokens, config)

                Case 527
                    NewObject = CreateRule_Expressionorpredicatelist(.Tokens, config)

                Case 528
                    NewObject = CreateRule_Expressionorpredicatelist_Comma(.Tokens, config)

                Case 529
                    NewObject = CreateRule_Specialfunction_Cast_Lparen_As_Rparen(.Tokens, config)

                Case 530
                    NewObject = CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(.Tokens, config)

                Case 531
                    NewObject = CreateRule_Specialfunction_Lparen_Rparen(.Tokens, config)

                Case 532
                    NewObject = CreateRule_Specialfunction_Lparen_Comma_Rparen(.Tokens, config)

                Case 533
                    NewObject = CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(.Tokens, config)

                Case 534
                    NewObject = CreateRule_Specialfunction_Lparen_Rparen2(.Tokens, config)

                Case 535
                    NewObject = CreateRule_Specialfunction(.Tokens, config)

                Case 536
                    NewObject = CreateRule_Specialfunctionname_Left(.Tokens, config)

                Case 537
                    NewObject = CreateRule_Specialfunctionname_Right(.Tokens, config)

                Case 538
                    NewObject = CreateRule_Specialfunctionname_Replace(.Tokens, config)

                Case 539
                    NewObject = CreateRule_Specialfunctionname_Concat(.Tokens, config)

                Case 540
                    NewObject = CreateRule_Optionalover(.Tokens, config)

                Case 541
                    NewObject = CreateRule_Optionalover2(.Tokens, config)

                Case 542
                    NewObject = CreateRule_Over_Over_Lparen_Rparen(.Tokens, config)

                Case 543
                    NewObject = CreateRule_Overdefinition(.Tokens, config)

                Case 544
                    NewObject = CreateRule_Dbfunction(.Tokens, config)

                Case 545
                    NewObject = CreateRule_Dbfunction2(.Tokens, config)

                Case 546
                    NewObject = CreateRule_String_agg_String_agg_Lparen_Rparen(.Tokens, config)

                Case 547
                    NewObject = CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(.Tokens, config)

                Case 548
                    NewObject = CreateRule_Withingroup(.Tokens, config)

                Case 549
                    NewObject = CreateRule_Partitionlist(.Tokens, config)

                Case 550
                    NewObject = CreateRule_Partitionlist2(.Tokens, config)

                Case 551
                    NewObject = CreateRule_Optionalcolumnnamelist(.Tokens, config)

                Case 552
                    NewObject = CreateRule_Optionalcolumnnamelist2(.Tokens, config)

                Case 553
                    NewObject = CreateRule_Partitionword_Partition(.Tokens, config)

                Case 554
                    NewObject = CreateRule_Optionalby_By(.Tokens, config)

                Case 555
                    NewObject = CreateRule_Optionalby(.Tokens, config)

                Case 556
                    NewObject = CreateRule_Framing(.Tokens, config)

                Case 557
                    NewObject = CreateRule_Framing_Previous_Rows(.Tokens, config)

                Case 558
                    NewObject = CreateRule_Framing_All_Rows(.Tokens, config)

                Case 559
                    NewObject = CreateRule_Framing_Next_Row(.Tokens, config)

                Case 560
                    NewObject = CreateRule_Framing_Previous_Row(.Tokens, config)

                Case 561
                    NewObject = CreateRule_Framing2(.Tokens, config)

                Case 562
                    NewObject = CreateRule_Frametype_Rows(.Tokens, config)

                Case 563
                    NewObject = CreateRule_Frametype_Range(.Tokens, config)

                Case 564
                    NewObject = CreateRule_Framerange(.Tokens, config)

                Case 565
                    NewObject = CreateRule_Framerange2(.Tokens, config)

                Case 566
                    NewObject = CreateRule_Start(.Tokens, config)

                Case 567
                    NewObject = CreateRule_Between_Between_And(.Tokens, config)

                Case 568
                    NewObject = CreateRule_Bound_Unbounded_Preceding(.Tokens, config)

                Case 569
                    NewObject = CreateRule_Bound_Integerliteral_Preceding(.Tokens, config)

                Case 570
                    NewObject = CreateRule_Bound_Current_Row(.Tokens, config)

                Case 571
                    NewObject = CreateRule_Bound_Integerliteral_Following(.Tokens, config)

                Case 572
                    NewObject = CreateRule_Bound_Unbounded_Following(.Tokens, config)

                Case 573
                    NewObject = CreateRule_Case_Case_End(.Tokens, config)

                Case 574
                    NewObject = CreateRule_Case_Iflparen_Rparen(.Tokens, config)

                Case 575
                    NewObject = CreateRule_Case_Iflparen_Comma_Rparen(.Tokens, config)

                Case 576
                    NewObject = CreateRule_Case_Iflparen_Comma_Comma_Rparen(.Tokens, config)

                Case 577
                    NewObject = CreateRule_Casetype(.Tokens, config)

                Case 578
                    NewObject = CreateRule_Casetype2(.Tokens, config)

                Case 579
                    NewObject = CreateRule_Casewhenlist(.Tokens, config)

                Case 580
                    NewObject = CreateRule_Casewhenlist2(.Tokens, config)

                Case 581
                    NewObject = CreateRule_Casewhen_When_Then(.Tokens, config)

                Case 582
                    NewObject = CreateRule_Casewhen_Value_When(.Tokens, config)

                Case 583
                    NewObject = CreateRule_Caseelse_Else(.Tokens, config)

                Case 584
                    NewObject = CreateRule_Caseelse(.Tokens, config)

                Case 585
                    NewObject = CreateRule_Tdfunctionname_Td(.Tokens, config)

                Case 586
                    NewObject = CreateRule_Tdfunctionname_Ytd(.Tokens, config)

                Case 587
                    NewObject = CreateRule_Tdfunctionname_Qtd(.Tokens, config)

                Case 588
                    NewObject = CreateRule_Tdfunctionname_Mtd(.Tokens, config)

                Case 589
                    NewObject = CreateRule_Iiffunction_Iif(.Tokens, config)

                Case 590
                    NewObject = CreateRule_Iiffunction_Sumif(.Tokens, config)

                Case 591
                    NewObject = CreateRule_Iiffunction_Maxif(.Tokens, config)

                Case 592
                    NewObject = CreateRule_Iiffunction_Minif(.Tokens, config)

                Case 593
                    NewObject = CreateRule_Iiffunction_Countif(.Tokens, config)

                Case 594
                    NewObject = CreateRule_Iiffunction_Avgif(.Tokens, config)

                Case 595
                    NewObject = CreateRule_Style_Comma_Integerliteral(.Tokens, config)

                Case 596
                    NewObject = CreateRule_Style_Comma(.Tokens, config)

                Case 597
                    NewObject = CreateRule_Style(.Tokens, config)

                Case 598
                    NewObject = CreateRule_Functionarguments_Lparen_Rparen(.Tokens, config)

                Case 599
                    NewObject = CreateRule_Distinct_Distinct(.Tokens, config)

                Case 600
                    NewObject = CreateRule_Distinct(.Tokens, config)

                Case 601
                    NewObject = CreateRule_Argumentlist_Comma(.Tokens, config)

                Case 602
                    NewObject = CreateRule_Argumentlist(.Tokens, config)

                Case 603
                    NewObject = CreateRule_Argumentlist2(.Tokens, config)

                Case 604
                    NewObject = CreateRule_Argumentitem_Times(.Tokens, config)

                Case 605
                    NewObject = CreateRule_Argumentitem(.Tokens, config)

                Case 606
                    NewObject = CreateRule_Windowargument(.Tokens, config)

                Case 607
                    NewObject = CreateRule_Foreachclause_For_Each(.Tokens, config)

                Case 608
                    NewObject = CreateRule_Foreachclause(.Tokens, config)

                Case 609
                    NewObject = CreateRule_Soloifstm_If(.Tokens, config)

                Case 610
                    NewObject = CreateRule_Ifelsestm_If(.Tokens, config)

                Case 611
                    NewObject = CreateRule_Else_Else(.Tokens, config)

                Case 612
                    NewObject = CreateRule_Else(.Tokens, config)

                Case 613
                    NewObject = CreateRule_Whilestm_While(.Tokens, config)

                Case 614
                    NewObject = CreateRule_Breakstm_Break(.Tokens, config)

                Case 615
                    NewObject = CreateRule_Deletestm_Delete_From(.Tokens, config)

                Case 616
                    NewObject = CreateRule_Deletestm_Delete(.Tokens, config)

                Case 617
                    NewObject = CreateRule_Truncatestm_Truncate_Table(.Tokens, config)

                Case 618
                    NewObject = CreateRule_Insertstm_Insert_Lparen_Rparen(.Tokens, config)

                Case 619
                    NewObject = CreateRule_Insertstm_Insert(.Tokens, config)

                Case 620
                    NewObject = CreateRule_Insertvalues_Values_Lparen_Rparen(.Tokens, config)

                Case 621
                    NewObject = CreateRule_Insertvalues(.Tokens, config)

                Case 622
                    NewObject = CreateRule_Bulkinsertstm_Bulk_Insert_From(.Tokens, config)

                Case 623
                    NewObject = CreateRule_Withbulkinsertoptions_With_Lparen_Rparen(.Tokens, config)

                Case 624
                    NewObject = CreateRule_Withbulkinsertoptions_Semi(.Tokens, config)

                Case 625
                    NewObject = CreateRule_Bulkparametername_Identifier(.Tokens, config)

                Case 626
                    NewObject = CreateRule_Bulkparameter(.Tokens, config)

                Case 627
                    NewObject = CreateRule_Bulkparameter_Eq(.Tokens, config)

                Case 628
                    NewObject = CreateRule_Bulkparameterlist_Comma(.Tokens, config)

                Case 629
                    NewObject = CreateRule_Bulkparameterlist(.Tokens, config)

                Case 630
                    NewObject = CreateRule_Truncateordeleteand_Truncate_And(.Tokens, config)

                Case 631
                    NewObject = CreateRule_Truncateordeleteand_Delete_And(.Tokens, config)

                Case 632
                    NewObject = CreateRule_Truncateordeleteand(.Tokens, config)

                Case 633
                    NewObject = CreateRule_Updatestm_Update_Set(.Tokens, config)

                Case 634
                    NewObject = CreateRule_Updatestm_Update(.Tokens, config)

                Case 635
                    NewObject = CreateRule_Updatestm_Updateall(.Tokens, config)

                Case 636
                    NewObject = CreateRule_Updatestm_Updatehistory(.Tokens, config)

                Case 637
                    NewObject = CreateRule_Deleteandinsertstm_Deleteandinsert(.Tokens, config)

                Case 638
                    NewObject = CreateRule_Truncateandinsertstm_Truncateandinsert(.Tokens, config)

                Case 639
                    NewObject = CreateRule_Mergestm_Merge_Using_On(.Tokens, config)

                Case 640
                    NewObject = CreateRule_Mergestm_Merge(.Tokens, config)

                Case 641
                    NewObject = CreateRule_Etlbasicoptions(.Tokens, config)

                Case 642
                    NewObject = CreateRule_Optionalidentity_Lparen_Rparen(.Tokens, config)

                Case 643
                    NewObject = CreateRule_Optionalidentity(.Tokens, config)

                Case 644
                    NewObject = CreateRule_Noaudit_No_audit(.Tokens, config)

                Case 645
                    NewObject = CreateRule_Noaudit(.Tokens, config)

                Case 646
                    NewObject = CreateRule_Nobk_No_bk(.Tokens, config)

                Case 647
                    NewObject = CreateRule_Nobk(.Tokens, config)

                Case 648
                    NewObject = CreateRule_Noalter_No_alter(.Tokens, config)

                Case 649
                    NewObject = CreateRule_Noalter(.Tokens, config)

                Case 650
                    NewObject = CreateRule_Mergetype_Upsert(.Tokens, config)

                Case 651
                    NewObject = CreateRule_Mergetype_Clone(.Tokens, config)

                Case 652
                    NewObject = CreateRule_Mergetype_Soft_Delete(.Tokens, config)

                Case 653
                    NewObject = CreateRule_Mergetype_History(.Tokens, config)

                Case 654
                    NewObject = CreateRule_Mergetype_All(.Tokens, config)

                Case 655
                    NewObject = CreateRule_Mergetype_Incremental(.Tokens, config)

                Case 656
                    NewObject = CreateRule_Mergetype_Update(.Tokens, config)

                Case 657
                    NewObject = CreateRule_Mergetype(.Tokens, config)

                Case 658
                    NewObject = CreateRule_Tableasalias(.Tokens, config)

                Case 659
                    NewObject = CreateRule_Tableasalias_As(.Tokens, config)

                Case 660
                    NewObject = CreateRule_Whenmatched_Whenmatched_Then_Update_Set(.Tokens, config)

                Case 661
                    NewObject = CreateRule_Whenmatched(.Tokens, config)

                Case 662
                    NewObject = CreateRule_Whenmatchedand_And(.Tokens, config)

                Case 663
                    NewObject = CreateRule_Whenmatchedand(.Tokens, config)

                Case 664
                    NewObject = CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(.Tokens, config)

                Case 665
                    NewObject = CreateRule_Whennotmatched(.Tokens, config)

                Case 666
                    NewObject = CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(.Tokens, config)

                Case 667
                    NewObject = CreateRule_Whennotmatchedbysource(.Tokens, config)

                Case 668
                    NewObject = CreateRule_Whennotmatchedbysourceaction_Update_Set(.Tokens, config)

                Case 669
                    NewObject = CreateRule_Whennotmatchedbysourceaction_Delete(.Tokens, config)

                Case 670
                    NewObject = CreateRule_All_All(.Tokens, config)

                Case 671
                    NewObject = CreateRule_All(.Tokens, config)

                Case 672
                    NewObject = CreateRule_Into_Into(.Tokens, config)

                Case 673
                    NewObject = CreateRule_Into(.Tokens, config)

                Case 674
                    NewObject = CreateRule_Partition_Partition_Lparen_Rparen(.Tokens, config)

                Case 675
                    NewObject = CreateRule_Optionalpartition(.Tokens, config)

                Case 676
                    NewObject = CreateRule_Optionalpartition2(.Tokens, config)

                Case 677
                    NewObject = CreateRule_Optionalfrom_From(.Tokens, config)

                Case 678
                    NewObject = CreateRule_Optionalfrom(.Tokens, config)

                Case 679
                    NewObject = CreateRule_Declarestrategystm_Declare_Strategy(.Tokens, config)

                Case 680
                    NewObject = CreateRule_Strategy(.Tokens, config)

                Case 681
                    NewObject = CreateRule_Strategyproperties(.Tokens, config)

                Case 682
                    NewObject = CreateRule_Strategyproperties2(.Tokens, config)

                Case 683
                    NewObject = CreateRule_Strategypropertylist(.Tokens, config)

                Case 684
                    NewObject = CreateRule_Strategypropertylist2(.Tokens, config)

                Case 685
                    NewObject = CreateRule_Strategyproperty(.Tokens, config)

                Case 686
                    NewObject = CreateRule_Strategyproperty2(.Tokens, config)

                Case 687
                    NewObject = CreateRule_Strategycolumns_Table_Lparen_Rparen(.Tokens, config)

                Case 688
                    NewObject = CreateRule_Additem_Add(.Tokens, config)

                Case 689
                    NewObject = CreateRule_Additem_Booleanliteral_Add(.Tokens, config)

                Case 690
                    NewObject = CreateRule_Itemtype_Columns(.Tokens, config)

                Case 691
                    NewObject = CreateRule_Itemtype_Business_Key(.Tokens, config)

                Case 692
                    NewObject = CreateRule_Itemtype_Create_Table(.Tokens, config)

                Case 693
                    NewObject = CreateRule_Strategyname_Identifier(.Tokens, config)

                Case 694
                    NewObject = CreateRule_Loadstm_Load_With(.Tokens, config)

                Case 695
                    NewObject = CreateRule_Optionalcreatecolumns_Lparen_Rparen(.Tokens, config)

                Case 696
                    NewObject = CreateRule_Optionalcreatecolumns(.Tokens, config)

                Case 697
                    NewObject = CreateRule_Source(.Tokens, config)

                Case 698
                    NewObject = CreateRule_Source_Lparen_Rparen(.Tokens, config)

                Case 699
                    NewObject = CreateRule_Source2(.Tokens, config)

                Case 700
                    NewObject = CreateRule_Loadtype_Update(.Tokens, config)

                Case 701
                    NewObject = CreateRule_Loadtype_Merge(.Tokens, config)

                Case 702
                    NewObject = CreateRule_Loadtype_Insert(.Tokens, config)

                Case 703
                    NewObject = CreateRule_Loadtype_Deleteandinsert(.Tokens, config)

                Case 704
                    NewObject = CreateRule_Loadtype_Truncateandinsert(.Tokens, config)

                Case 705
                    NewObject = CreateRule_Loadtype_Updatehistory(.Tokens, config)

                Case 706
                    NewObject = CreateRule_Loadtype_Updateall(.Tokens, config)

                Case 707
                    NewObject = CreateRule_Loadtype_Delete(.Tokens, config)

                Case 708
                    NewObject = CreateRule_Etloptions(.Tokens, config)

                Case 709
                    NewObject = CreateRule_Whenmatchedclause_Whenmatched_And_Then_Update(.Tokens, config)

                Case 710
                    NewObject = CreateRule_Whenmatchedclause_Whenmatched_And_Then_Delete(.Tokens, config)

                Case 711
                    NewObject = CreateRule_Whenmatchedclause(.Tokens, config)

                Case 712
                    NewObject = CreateRule_Settingmodifiedclause_Whenmodified_Then_Set(.Tokens, config)

                Case 713
                    NewObject = CreateRule_Settingmodifiedclause(.Tokens, config)

                Case 714
                    NewObject = CreateRule_Settingupdateclause_Whenupdate_Then_Set(.Tokens, config)

                Case 715
                    NewObject = CreateRule_Settingupdateclause(.Tokens, config)

                Case 716
                    NewObject = CreateRule_Settinginsertclause_Wheninsert_Then_Set(.Tokens, config)

                Case 717
                    NewObject = CreateRule_Settinginsertclause(.Tokens, config)

                Case 718
                    NewObject = CreateRule_Settingdeleteclause_Whenmissing_Then_Set(.Tokens, config)

                Case 719
                    NewObject = CreateRule_Settingdeleteclause_Whenmissing_Then_Delete(.Tokens, config)

                Case 720
                    NewObject = CreateRule_Settingdeleteclause(.Tokens, config)

                Case 721
                    NewObject = CreateRule_Dropviewstm_Drop_View(.Tokens, config)

                Case 722
                    NewObject = CreateRule_Createviewstm_Create_View(.Tokens, config)

                Case 723
                    NewObject = CreateRule_View(.Tokens, config)

                Case 724
                    NewObject = CreateRule_Viewcontent(.Tokens, config)

                Case 725
                    NewObject = CreateRule_Viewcontent2(.Tokens, config)

                Case 726
                    NewObject = CreateRule_Viewname_Identifier(.Tokens, config)

                Case 727
                    NewObject = CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On_Procedure(.Tokens, config)

                Case 728
                    NewObject = CreateRule_Createextendedpropertystm_Create_Extended_Property_On_Procedure_With_Value(.Tokens, config)

                Case 729
                    NewObject = CreateRule_Extendedpropertyname_Identifier(.Tokens, config)

                Case 730
                    NewObject = CreateRule_Dropprocedurestm_Drop_Procedure(.Tokens, config)

                Case 731
                    NewObject = CreateRule_Createprocedurestm_Create_Procedure(.Tokens, config)

                Case 732
                    NewObject = CreateRule_Proceduretype_Main(.Tokens, config)

                Case 733
                    NewObject = CreateRule_Proceduretype(.Tokens, config)

                Case 734
                    NewObject = CreateRule_Procedure(.Tokens, config)

                Case 735
                    NewObject = CreateRule_Optionalprocedurename(.Tokens, config)

                Case 736
                    NewObject = CreateRule_Optionalprocedurename2(.Tokens, config)

                Case 737
                    NewObject = CreateRule_Procedurebody(.Tokens, config)

                Case 738
                    NewObject = CreateRule_Procedurebody2(.Tokens, config)

                Case 739
                    NewObject = CreateRule_Procedurebody3(.Tokens, config)

                Case 740
                    NewObject = CreateRule_Procedureparams_Lparen_Rparen(.Tokens, config)

                Case 741
                    NewObject = CreateRule_Procedureparams(.Tokens, config)

                Case 742
                    NewObject = CreateRule_Procedurename_Identifier(.Tokens, config)

                Case 743
                    NewObject = CreateRule_Functionname_Identifier(.Tokens, config)

                Case 744
                    NewObject = CreateRule_Withoutlogger_Without_Logger(.Tokens, config)

                Case 745
                    NewObject = CreateRule_Withoutlogger(.Tokens, config)

                Case 746
                    NewObject = CreateRule_Parameterlist_Comma(.Tokens, config)

                Case 747
                    NewObject = CreateRule_Parameterlist(.Tokens, config)

                Case 748
                    NewObject = CreateRule_Parameterlist2(.Tokens, config)

                Case 749
                    NewObject = CreateRule_Parameter(.Tokens, config)

                Case 750
                    NewObject = CreateRule_Parameter2(.Tokens, config)

                Case 751
                    NewObject = CreateRule_Output_Out(.Tokens, config)

                Case 752
                    NewObject = CreateRule_Output_Output(.Tokens, config)

                Case 753
                    NewObject = CreateRule_Output(.Tokens, config)

                Case 754
                    NewObject = CreateRule_As_As(.Tokens, config)

                Case 755
                    NewObject = CreateRule_As_Is(.Tokens, config)

                Case 756
                    NewObject = CreateRule_As(.Tokens, config)

                Case 757
                    NewObject = CreateRule_Defaultvalue_Eq(.Tokens, config)

                Case 758
                    NewObject = CreateRule_Defaultvalue(.Tokens, config)

                Case 759
                    NewObject = CreateRule_Dropfunctionstm_Drop_Function(.Tokens, config)

                Case 760
                    NewObject = CreateRule_Createfunctionstm_Create_Function(.Tokens, config)

                Case 761
                    NewObject = CreateRule_Function_Lparen_Rparen_Returns(.Tokens, config)

                Case 762
                    NewObject = CreateRule_Function_Lparen_Rparen_Returns_Table(.Tokens, config)

                Case 763
                    NewObject = CreateRule_Returnstm_Return(.Tokens, config)

                Case 764
                    NewObject = CreateRule_Returnstm_Return2(.Tokens, config)

                Case 765
                    NewObject = CreateRule_Functionbody(.Tokens, config)

                Case 766
                    NewObject = CreateRule_Functionbody2(.Tokens, config)

                Case 767
                    NewObject = CreateRule_Declarelogger_Declare_Semi(.Tokens, config)

                Case 768
                    NewObject = CreateRule_Logger_Logger(.Tokens, config)

                Case 769
                    NewObject = CreateRule_Default_Default(.Tokens, config)

                Case 770
                    NewObject = CreateRule_Default(.Tokens, config)

                Case 771
                    NewObject = CreateRule_Loggername_Identifier(.Tokens, config)

                Case 772
                    NewObject = CreateRule_Optionalparameterlist_Lparen_Rparen(.Tokens, config)

                Case 773
                    NewObject = CreateRule_Optionalparameterlist(.Tokens, config)

                Case 774
                    NewObject = CreateRule_Loggerclauselist(.Tokens, config)

                Case 775
                    NewObject = CreateRule_Loggerclauselist2(.Tokens, config)

                Case 776
                    NewObject = CreateRule_Loggerclause_Begin_End(.Tokens, config)

                Case 777
                    NewObject = CreateRule_Clausetype(.Tokens, config)

                Case 778
                    NewObject = CreateRule_Clausetype2(.Tokens, config)

                Case 779
                    NewObject = CreateRule_Clausetype3(.Tokens, config)

                Case 780
                    NewObject = CreateRule_Clausetype4(.Tokens, config)

                Case 781
                    NewObject = CreateRule_Procedureinit_Procedure(.Tokens, config)

                Case 782
                    NewObject = CreateRule_Procedurefinalizization_Procedure(.Tokens, config)

                Case 783
                    NewObject = CreateRule_Statementinit_Statement(.Tokens, config)

                Case 784
                    NewObject = CreateRule_Statementfinalizization_Statement(.Tokens, config)

                Case 785
                    NewObject = CreateRule_Initialization_Initialization(.Tokens, config)

                Case 786
                    NewObject = CreateRule_Finalization_Finalization(.Tokens, config)

                Case 787
                    NewObject = CreateRule_Declarestm_Declare(.Tokens, config)

                Case 788
                    NewObject = CreateRule_Declarelist(.Tokens, config)

                Case 789
                    NewObject = CreateRule_Declarelist2(.Tokens, config)

                Case 790
                    NewObject = CreateRule_Optionaldeclarelist(.Tokens, config)

                Case 791
                    NewObject = CreateRule_Optionaldeclarelist2(.Tokens, config)

                Case 792
                    NewObject = CreateRule_Variabledeclaration(.Tokens, config)

                Case 793
                    NewObject = CreateRule_Variabledeclaration_Eq(.Tokens, config)

                Case 794
                    NewObject = CreateRule_Variabledeclarationlist_Comma(.Tokens, config)

                Case 795
                    NewObject = CreateRule_Variabledeclarationlist(.Tokens, config)

                Case 796
                    NewObject = CreateRule_Onoff_On(.Tokens, config)

                Case 797
                    NewObject = CreateRule_Onoff_Off(.Tokens, config)

                Case 798
                    NewObject = CreateRule_Onoff(.Tokens, config)

                Case 799
                    NewObject = CreateRule_Setstm_Set(.Tokens, config)

                Case 800
                    NewObject = CreateRule_Setstm_Set2(.Tokens, config)

                Case 801
                    NewObject = CreateRule_Variablename_Identifier(.Tokens, config)

                Case 802
                    NewObject = CreateRule_Executestm(.Tokens, config)

                Case 803
                    NewObject = CreateRule_Executestm_Eq(.Tokens, config)

                Case 804
                    NewObject = CreateRule_Executeprocedurename(.Tokens, config)

                Case 805
                    NewObject = CreateRule_Executeprocedurename_Load(.Tokens, config)

                Case 806
                    NewObject = CreateRule_Executeword_Execute(.Tokens, config)

                Case 807
                    NewObject = CreateRule_Executeword_Exec(.Tokens, config)

                Case 808
                    NewObject = CreateRule_Execparams_Comma(.Tokens, config)

                Case 809
                    NewObject = CreateRule_Execparams(.Tokens, config)

                Case 810
                    NewObject = CreateRule_Execparams2(.Tokens, config)

                Case 811
                    NewObject = CreateRule_Execparam(.Tokens, config)

                Case 812
                    NewObject = CreateRule_Execparam_Eq(.Tokens, config)

                Case 813
                    NewObject = CreateRule_Createtablestm_Create_Table_Lparen_Rparen(.Tokens, config)

                Case 814
                    NewObject = CreateRule_Createtablestm_Create_Table(.Tokens, config)

                Case 815
                    NewObject = CreateRule_Fact_Fact(.Tokens, config)

                Case 816
                    NewObject = CreateRule_Fact(.Tokens, config)

                Case 817
                    NewObject = CreateRule_Optionalrows(.Tokens, config)

                Case 818
                    NewObject = CreateRule_Optionalrows2(.Tokens, config)

                Case 819
                    NewObject = CreateRule_Droptablestm_Drop_Table(.Tokens, config)

                Case 820
                    NewObject = CreateRule_Oralterorreplace_Or_Alter(.Tokens, config)

                Case 821
                    NewObject = CreateRule_Oralterorreplace_Or_Replace(.Tokens, config)

                Case 822
                    NewObject = CreateRule_Oralterorreplace(.Tokens, config)

                Case 823
                    NewObject = CreateRule_Ifexists_If_Exists(.Tokens, config)

                Case 824
                    NewObject = CreateRule_Ifexists(.Tokens, config)

                Case 825
                    NewObject = CreateRule_Ifnotexists_If_Not_Exists(.Tokens, config)

                Case 826
                    NewObject = CreateRule_Ifnotexists(.Tokens, config)

                Case 827
                    NewObject = CreateRule_Createcolumnlist_Comma(.Tokens, config)

                Case 828
                    NewObject = CreateRule_Createcolumnlist(.Tokens, config)

                Case 829
                    NewObject = CreateRule_Createcolumn(.Tokens, config)

                Case 830
                    NewObject = CreateRule_Createcolumn2(.Tokens, config)

                Case 831
                    NewObject = CreateRule_Tableconstraint_Constraint(.Tokens, config)

                Case 832
                    NewObject = CreateRule_Tableconstraint_Index(.Tokens, config)

                Case 833
                    NewObject = CreateRule_Tableconstraint(.Tokens, config)

                Case 834
                    NewObject = CreateRule_Optionalconstraintname(.Tokens, config)

                Case 835
                    NewObject = CreateRule_Optionalconstraintname2(.Tokens, config)

                Case 836
                    NewObject = CreateRule_Constraintname_Identifier(.Tokens, config)

                Case 837
                    NewObject = CreateRule_Tableconstraintdefinition(.Tokens, config)

                Case 838
                    NewObject = CreateRule_Tableconstraintdefinition2(.Tokens, config)

                Case 839
                    NewObject = CreateRule_Tableconstraintdefinition3(.Tokens, config)

                Case 840
                    NewObject = CreateRule_Tableconstraintdefinition4(.Tokens, config)

                Case 841
                    NewObject = CreateRule_Columndefinition(.Tokens, config)

                Case 842
                    NewObject = CreateRule_Createcolumndefinition(.Tokens, config)

                Case 843
                    NewObject = CreateRule_Createcolumndefinition_As(.Tokens, config)

                Case 844
                    NewObject = CreateRule_Optionaltype(.Tokens, config)

                Case 845
                    NewObject = CreateRule_Optionaltype2(.Tokens, config)

                Case 846
                    NewObject = CreateRule_Optionalconstraintlist(.Tokens, config)

                Case 847
                    NewObject = CreateRule_Optionalconstraintlist2(.Tokens, config)

                Case 848
                    NewObject = CreateRule_Constraintlist(.Tokens, config)

                Case 849
                    NewObject = CreateRule_Constraintlist2(.Tokens, config)

                Case 850
                    NewObject = CreateRule_Checkconstraint_Check_Lparen_Rparen(.Tokens, config)

                Case 851
                    NewObject = CreateRule_Columnconstraint(.Tokens, config)

                Case 852
                    NewObject = CreateRule_Columnconstraint2(.Tokens, config)

                Case 853
                    NewObject = CreateRule_Columnconstraint3(.Tokens, config)

                Case 854
                    NewObject = CreateRule_Columnconstraint4(.Tokens, config)

                Case 855
                    NewObject = CreateRule_Columnconstraint5(.Tokens, config)

                Case 856
                    NewObject = CreateRule_Columnconstraint6(.Tokens, config)

                Case 857
                    NewObject = CreateRule_Nullnotnull_Null(.Tokens, config)

                Case 858
                    NewObject = CreateRule_Nullnotnull_Not_Null(.Tokens, config)

                Case 859
                    NewObject = CreateRule_Identityconstraint_Identity(.Tokens, config)

                Case 860
                    NewObject = CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(.Tokens, config)

                Case 861
                    NewObject = CreateRule_Identityconstraint_Auto_increment(.Tokens, config)

                Case 862
                    NewObject = CreateRule_Integervalue_Minus_Integerliteral(.Tokens, config)

                Case 863
                    NewObject = CreateRule_Integervalue_Plus_Integerliteral(.Tokens, config)

                Case 864
                    NewObject = CreateRule_Integervalue_Integerliteral(.Tokens, config)

                Case 865
                    NewObject = CreateRule_Defaultconstraint_Default(.Tokens, config)

                Case 866
                    NewObject = CreateRule_Uniqueconstraint(.Tokens, config)

                Case 867
                    NewObject = CreateRule_Uniquetype_Primary_Key(.Tokens, config)

                Case 868
                    NewObject = CreateRule_Uniquetype_Unique(.Tokens, config)

                Case 869
                    NewObject = CreateRule_Uniquetype_Nonunique(.Tokens, config)

                Case 870
                    NewObject = CreateRule_Clusteredtype_Clustered(.Tokens, config)

                Case 871
                    NewObject = CreateRule_Clusteredtype_Nonclustered(.Tokens, config)

                Case 872
                    NewObject = CreateRule_Clusteredtype(.Tokens, config)

                Case 873
                    NewObject = CreateRule_Constraintcolumns_Lparen_Rparen(.Tokens, config)

                Case 874
                    NewObject = CreateRule_Constraintcolumns(.Tokens, config)

                Case 875
                    NewObject = CreateRule_Foreignconstraint_References(.Tokens, config)

                Case 876
                    NewObject = CreateRule_Defaultcolumnconstraint_For(.Tokens, config)

                Case 877
                    NewObject = CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(.Tokens, config)

                Case 878
                    NewObject = CreateRule_Optionalforeignkey(.Tokens, config)

                Case 879
                    NewObject = CreateRule_Referencedcolumns_Lparen_Rparen(.Tokens, config)

                Case 880
                    NewObject = CreateRule_Referencedcolumns(.Tokens, config)

                Case 881
                    NewObject = CreateRule_Constraintcolumnlist_Comma(.Tokens, config)

                Case 882
                    NewObject = CreateRule_Constraintcolumnlist(.Tokens, config)

                Case 883
                    NewObject = CreateRule_Constraintcolumn(.Tokens, config)

                Case 884
                    NewObject = CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(.Tokens, config)

                Case 885
                    NewObject = CreateRule_Checkornocheck_Check(.Tokens, config)

                Case 886
                    NewObject = CreateRule_Checkornocheck_Nocheck(.Tokens, config)

                Case 887
                    NewObject = CreateRule_Withcheckornocheck_With_Check(.Tokens, config)

                Case 888
                    NewObject = CreateRule_Withcheckornocheck_With_Nocheck(.Tokens, config)

                Case 889
                    NewObject = CreateRule_Withcheckornocheck(.Tokens, config)

                Case 890
                    NewObject = CreateRule_Ondelete_On_Delete(.Tokens, config)

                Case 891
                    NewObject = CreateRule_Ondelete(.Tokens, config)

                Case 892
                    NewObject = CreateRule_Ondeleteoption_Cascade(.Tokens, config)

                Case 893
                    NewObject = CreateRule_Ondeleteoption_Set_Null(.Tokens, config)

                Case 894
                    NewObject = CreateRule_Ondeleteoption_Set_Default(.Tokens, config)

                Case 895
                    NewObject = CreateRule_Ondeleteoption_Noaction(.Tokens, config)

                Case 896
                    NewObject = CreateRule_Altertablestm_Alter_Table(.Tokens, config)

                Case 897
                    NewObject = CreateRule_Tablealteration_Add(.Tokens, config)

                Case 898
                    NewObject = CreateRule_Tablealteration_Alter_Column(.Tokens, config)

                Case 899
                    NewObject = CreateRule_Tablealteration_Drop_Column(.Tokens, config)

                Case 900
                    NewObject = CreateRule_Tablealteration_Drop_Constraint(.Tokens, config)

                Case 901
                    NewObject = CreateRule_Tablealteration_Drop_Index(.Tokens, config)

                Case 902
                    NewObject = CreateRule_Tablealteration_Lparen_Rparen(.Tokens, config)

                Case 903
                    NewObject = CreateRule_Ifnotexistsorreplace_If_Not_Exists(.Tokens, config)

                Case 904
                    NewObject = CreateRule_Ifnotexistsorreplace_Or_Replace(.Tokens, config)

                Case 905
                    NewObject = CreateRule_Ifnotexistsorreplace(.Tokens, config)

                Case 906
                    NewObject = CreateRule_Username_Identifier(.Tokens, config)

                Case 907
                    NewObject = CreateRule_Createschemastm_Create_Schema(.Tokens, config)

                Case 908
                    NewObject = CreateRule_Createschemastm_Create_Schema_Authorization(.Tokens, config)

                Case 909
                    NewObject = CreateRule_Schemaname_Identifier(.Tokens, config)

                Case 910
                    NewObject = CreateRule_Dropschemastm_Drop_Schema(.Tokens, config)

                Case 911
                    NewObject = CreateRule_Executedynamicstm_Execute_Lparen_Rparen(.Tokens, config)

                Case 912
                    NewObject = CreateRule_Executedynamicsqlstm_Execute_Dynamic(.Tokens, config)

                Case 913
                    NewObject = CreateRule_Printstm_Print(.Tokens, config)

                Case 914
                    NewObject = CreateRule_Assertstm_Assert_Else(.Tokens, config)

                Case 915
                    NewObject = CreateRule_Assertstm_Assert(.Tokens, config)

                Case 916
                    NewObject = CreateRule_Assertelse(.Tokens, config)

                Case 917
                    NewObject = CreateRule_Assertelse2(.Tokens, config)

                Case 918
                    NewObject = CreateRule_Assertelse3(.Tokens, config)

                Case 919
                    NewObject = CreateRule_Assertsnowflake_Snowflake(.Tokens, config)

                Case 920
                    NewObject = CreateRule_Assertcondition(.Tokens, config)

                Case 921
                    NewObject = CreateRule_Assertcondition2(.Tokens, config)

                Case 922
                    NewObject = CreateRule_Assertpredicate(.Tokens, config)

                Case 923
                    NewObject = CreateRule_Assertexists_That_Exists(.Tokens, config)

                Case 924
                    NewObject = CreateRule_Allrows_All_Rows(.Tokens, config)

                Case 925
                    NewObject = CreateRule_Allrows(.Tokens, config)

                Case 926
                    NewObject = CreateRule_Optionalindexname(.Tokens, config)

                Case 927
                    NewObject = CreateRule_Optionalindexname2(.Tokens, config)

                Case 928
                    NewObject = CreateRule_Indexname_Identifier(.Tokens, config)

                Case 929
                    NewObject = CreateRule_Dropindexstm_Drop_Index_On(.Tokens, config)

                Case 930
                    NewObject = CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(.Tokens, config)

                Case 931
                    NewObject = CreateRule_Unique_Unique(.Tokens, config)

                Case 932
                    NewObject = CreateRule_Unique(.Tokens, config)

                Case 933
                    NewObject = CreateRule_Orreplace_Or_Replace(.Tokens, config)

                Case 934
                    NewObject = CreateRule_Orreplace_Or_Alter(.Tokens, config)

                Case 935
                    NewObject = CreateRule_Orreplace(.Tokens, config)

                Case 936
                    NewObject = CreateRule_Includeindexcolumns_Include_Lparen_Rparen(.Tokens, config)

                Case 937
                    NewObject = CreateRule_Includeindexcolumns(.Tokens, config)

                Case 938
                    NewObject = CreateRule_Partialindex_Where(.Tokens, config)

                Case 939
                    NewObject = CreateRule_Partialindex(.Tokens, config)

                Case 940
                    NewObject = CreateRule_Dbname_Identifier(.Tokens, config)

                Case 941
                    NewObject = CreateRule_Createdatabasestm_Create_Database(.Tokens, config)

                Case 942
                    NewObject = CreateRule_Dropdatabasestm_Drop_Database(.Tokens, config)

                Case 943
                    NewObject = CreateRule_Alterdatabasestm_Alter_Database(.Tokens, config)

                Case 944
                    NewObject = CreateRule_Databasealteration(.Tokens, config)

                Case 945
                    NewObject = CreateRule_Databasealteration_Set_Semi(.Tokens, config)

                Case 946
                    NewObject = CreateRule_Databaseparameter_Identifier(.Tokens, config)

                Case 947
                    NewObject = CreateRule_Databaseparametervalue_On(.Tokens, config)

                Case 948
                    NewObject = CreateRule_Databaseparametervalue_Off(.Tokens, config)

                Case 949
                    NewObject = CreateRule_Databaseparametervalue(.Tokens, config)

                Case 950
                    NewObject = CreateRule_Alterdatabasetermination_With(.Tokens, config)

                Case 951
                    NewObject = CreateRule_Alterdatabasetermination(.Tokens, config)

                Case 952
                    NewObject = CreateRule_Termination_No_wait(.Tokens, config)

                Case 953
                    NewObject = CreateRule_Termination_Rollback_Immediate(.Tokens, config)

                Case 954
                    NewObject = CreateRule_Usedatabasestm_Use(.Tokens, config)

                Case 955
                    NewObject = CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(.Tokens, config)

                Case 956
                    NewObject = CreateRule_Updatestatisticsstm_Updatestatistics(.Tokens, config)

                Case 957
                    NewObject = CreateRule_Indexlist_Comma(.Tokens, config)

                Case 958
                    NewObject = CreateRule_Indexlist(.Tokens, config)

                Case 959
                    NewObject = CreateRule_Optionalindexlist_Lparen_Rparen(.Tokens, config)

                Case 960
                    NewObject = CreateRule_Optionalindexlist(.Tokens, config)

                Case 961
                    NewObject = CreateRule_Fullscanoption_Withfullscan(.Tokens, config)

                Case 962
                    NewObject = CreateRule_Fullscanoption(.Tokens, config)

                Case 963
                    NewObject = CreateRule_Line(.Tokens, config)

                Case 964
                    NewObject = CreateRule_Line2(.Tokens, config)

                Case 965
                    NewObject = CreateRule_Line3(.Tokens, config)

                Case 966
                    NewObject = CreateRule_Line4(.Tokens, config)

                Case 967
                    NewObject = CreateRule_Propertynameequal_Set_property_name_equal(.Tokens, config)

                Case 968
                    NewObject = CreateRule_Lineliteral(.Tokens, config)

                Case 969
                    NewObject = CreateRule_Lineliteral2(.Tokens, config)

                Case 970
                    NewObject = CreateRule_Objectlinelist(.Tokens, config)

                Case 971
                    NewObject = CreateRule_Objectlinelist2(.Tokens, config)

                Case 972
                    NewObject = CreateRule_Objectline(.Tokens, config)

                Case 973
                    NewObject = CreateRule_Objectline2(.Tokens, config)

                Case 974
                    NewObject = CreateRule_Optionalstring(.Tokens, config)

                Case 975
                    NewObject = CreateRule_Optionalstring2(.Tokens, config)

                Case 976
                    NewObject = CreateRule_Objectliteral_Lparen_Rparen(.Tokens, config)

                ' FILE '..' / URI '..' as a value (FileInfoSerializer, UriLiteralValue write them so): the location itself.
                Case 977
                    ' The highest sequential index in the table. CreateRule_Objectliteral is
                    ' shared with index 47, so both rules produce objects through the same code
                    ' path.
                    NewObject = CreateRule_Objectliteral(.Tokens, config)

            End Select

        End With

        ' The result is exactly what the chosen builder returned, including Nothing if the builder
        ' itself returns Nothing. The caller cannot tell that result apart from an index that
        ' matched no arm.
        Return NewObject

    End Function

End Class
