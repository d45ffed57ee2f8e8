' Turns each reduction reported by the GOLD parser engine into an object by dispatching on the
' reduction's rule index. CreateNewObject reads Rule.Index from the reduction and matches it
' against a fixed table of 1014 cases numbered 0 to 1013. It then calls the one CreateRule_
' handler bound to that number, passing the reduction's Tokens and the caller's config. The
' handler's return value passes straight back to the caller, and an index outside the table gets
' Nothing. Because the numbers are positions in the grammar's rule table, the cases stay correct
' only while they line up with the grammar the engine loaded. The class is MustInherit and the
' method is Protected, so the dispatch runs only through a derived instance.
Partial Friend MustInherit Class TemplateParser
    Inherits GoldParser.Parser

    ''' <summary>
    ''' Two cases give the same Nothing result: an index that matches no case, and a handler that
    ''' itself returns Nothing, so callers cannot tell them apart from the return value alone. The
    ''' result is typed Object, and callers must cast it to whatever the chosen handler produced.
    ''' The config argument is handed to the handler exactly as received, so the handler works
    ''' against the caller's settings and not against anything chosen here.
    ''' </summary>
    Protected Function CreateNewObject(ByVal TheReduction As GoldParser.Reduction, ByVal config As Config) As Object

        ' An unmatched rule index gets its result from this starting value. With no Case Else
        ' below, an index outside the table leaves it untouched, and it is returned as is.
        Dim NewObject As Object = Nothing

        'Now, we will step through each possible rule and create the proper code
        '   needed to assign to NewObject.  Note, that most use CreateRule_XXXXX
        '   to create their value.  However, for simple rules, or reductions 
        '   that we are only interested in some of the members, we can simply
        '   assign the value right here.  The choice is up to you.
        With TheReduction

            ' TheReduction is evaluated once for the With block, so if it is Nothing, reading
            ' .Rule here throws NullReferenceException before any handler runs. Select Case
            ' compares the index against the Case values top to bottom and takes the first match.
            ' A Case value repeated further down would therefore never be reached. The index is
            ' the rule's position in the grammar table the GOLD engine loaded, so reordering rules
            ' in the grammar changes every index after the change.
            Select Case .Rule.Index

                ' Index 0 is the first rule of the loaded grammar table, and the cases below climb
                ' one at a time to 1013 with no gaps. Matching is by value, so the order of these
                ' Case blocks does not change which handler runs. Keeping them sorted is what lets
                ' a reader check any index against the grammar table entry by entry.
                Case 0
                    ' Every branch in this Select has this same shape: a single call that receives
                    ' the reduction's Tokens and the caller's config, with no work done inline.
                    ' Only the choice of handler varies from branch to branch.
                    NewObject = CreateRule_Inicio(.Tokens, config)

                Case 1
                    NewObject = CreateRule_Inicio_Crono_deserialize(.Tokens, config)

                Case 2
                    NewObject = CreateRule_Inicio_Crono_deserialize_into(.Tokens, config)

                ' Worked lookup: a reduction whose rule index is 4 passes Cases 0 to 3, matches
                ' the block after this one, and calls CreateRule_Programa2. Indices 3 and 4 are
                ' the only two handlers named with the Programa prefix.
                Case 3
                    NewObject = CreateRule_Programa(.Tokens, config)

                Case 4
                    NewObject = CreateRule_Programa2(.Tokens, config)

                Case 5
                    NewObject = CreateRule_Sqlstms(.Tokens, config)

                Case 6
                    NewObject = CreateRule_Sqlstms2(.Tokens, config)

                ' Indices 7 and 8 sit next to each other with names that differ only by the
                ' _Lparen_Rparen ending. The Case value, not the name, selects the call. Swapping
                ' the two numbers would send each reduction to the other handler with no error at
                ' build time.
                Case 7
                    NewObject = CreateRule_Object_Lparen_Rparen(.Tokens, config)

                Case 8
                    NewObject = CreateRule_Object(.Tokens, config)

                Case 9
                    NewObject = CreateRule_Deserializable(.Tokens, config)

                Case 10
                    NewObject = CreateRule_Deserializable2(.Tokens, config)

                ' Indices 11 to 13 go to the three Stringvalue handlers, 14 to Textliteralvalue,
                ' and 15 and 16 to the two Stringlist handlers. If the grammar table gains a rule
                ' ahead of index 11, each of these Case numbers, and every one after them in this
                ' Select, must move up by one to keep the pairing.
                Case 11
                    NewObject = CreateRule_Stringvalue_Stringliteral(.Tokens, config)

                Case 12
                    NewObject = CreateRule_Stringvalue_Textliteral(.Tokens, config)

                Case 13
                    NewObject = CreateRule_Stringvalue_Interpolatedtextliteral(.Tokens, config)

                Case 14
                    NewObject = CreateRule_Textliteralvalue_Textliteral(.Tokens, config)

                Case 15
                    NewObject = CreateRule_Stringlist_Comma(.Tokens, config)

                Case 16
                    NewObject = CreateRule_Stringlist(.Tokens, config)

                ' Indices 17 to 27 are the eleven Literal handlers. The ones named after a
                ' terminal (Integerliteral at 17, Hexliteral at 18, Realliteral at 19 and so on)
                ' are interleaved with the two bare names at 20 and 27, so name order and index
                ' order are independent here. Worked lookup: index 24 calls
                ' CreateRule_Literal_Null.
                Case 17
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
                    NewObject = CreateRule_Negativeliteral_Minus_Integerliteral(.Tokens, config)

                Case 29
                    NewObject = CreateRule_Negativeliteral_Minus_Realliteral(.Tokens, config)

                ' Suffix digits count reuse of the same bare name, not position in the run. Index
                ' 30 is Expressionliteral, 31 is Expressionliteral2, 32 carries _Plus, and 33 is
                ' Expressionliteral3 even though it is the fourth entry. Reading a digit as an
                ' offset from the first index would pick the wrong Case when editing this block.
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

                ' The two name families here are numbered independently. Index 39 is
                ' Value_Lparen_Rparen and 40 is Value_Lparen_Rparen2; the bare Value then starts
                ' again at 41, with Value2 to Value4 at 42, 43 and 44. So Value3 sits at index 43,
                ' not at 39 + 3.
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

                ' Genericliteral spans 49 to 57: the bare name at 49, four handlers named after
                ' terminals at 50 to 53, and the numbered handlers 2 to 5 at 54 to 57. In that
                ' numbered tail, digit k sits at index 52 + k, so Genericliteral5 is at 57.
                Case 49
                    NewObject = CreateRule_Genericliteral(.Tokens, config)

                Case 50
                    NewObject = CreateRule_Genericliteral_Object_type(.Tokens, config)

                Case 51
                    NewObject = CreateRule_Genericliteral_Directory(.Tokens, config)

                Case 52
                    NewObject = CreateRule_Genericliteral_Parameter_list_Lparen_Rparen(.Tokens, config)

                Case 53
                    NewObject = CreateRule_Genericliteral_Where_Lparen_Rparen(.Tokens, config)

                Case 54
                    NewObject = CreateRule_Genericliteral2(.Tokens, config)

                Case 55
                    NewObject = CreateRule_Genericliteral3(.Tokens, config)

                Case 56
                    NewObject = CreateRule_Genericliteral4(.Tokens, config)

                Case 57
                    NewObject = CreateRule_Genericliteral5(.Tokens, config)

                Case 58
                    NewObject = CreateRule_Listvalue_Lparen_Rparen(.Tokens, config)

                Case 59
                    NewObject = CreateRule_Emptyablelist(.Tokens, config)

                Case 60
                    NewObject = CreateRule_Emptyablelist2(.Tokens, config)

                Case 61
                    NewObject = CreateRule_Objecttype_Identifier(.Tokens, config)

                Case 62
                    NewObject = CreateRule_Objecttype(.Tokens, config)

                Case 63
                    NewObject = CreateRule_Reservedtypes_Snowflake(.Tokens, config)

                Case 64
                    NewObject = CreateRule_Reservedtypes_Database(.Tokens, config)

                Case 65
                    NewObject = CreateRule_Reservedtypes_Table(.Tokens, config)

                ' List, List2 and List3 take 66, 67 and 68, and Literallist follows at 69 and 70
                ' with the _Comma form first. Each call passes the Tokens of this one reduction,
                ' so a handler here works from the symbols of the rule being reduced rather than
                ' from the whole input.
                Case 66
                    NewObject = CreateRule_List(.Tokens, config)

                Case 67
                    NewObject = CreateRule_List2(.Tokens, config)

                Case 68
                    NewObject = CreateRule_List3(.Tokens, config)

                Case 69
                    NewObject = CreateRule_Literallist_Comma(.Tokens, config)

                Case 70
                    NewObject = CreateRule_Literallist(.Tokens, config)

                Case 71
                    NewObject = CreateRule_Propertyname_Identifier(.Tokens, config)

                Case 72
                    NewObject = CreateRule_Propertyname(.Tokens, config)

                Case 73
                    NewObject = CreateRule_Reservedword_To(.Tokens, config)

                Case 74
                    NewObject = CreateRule_Propertyassigment_Eq(.Tokens, config)

                Case 75
                    NewObject = CreateRule_Propertyvalue(.Tokens, config)

                Case 76
                    NewObject = CreateRule_Propertyvalue2(.Tokens, config)

                Case 77
                    NewObject = CreateRule_Propertyvalue3(.Tokens, config)

                Case 78
                    NewObject = CreateRule_Assigment(.Tokens, config)

                Case 79
                    NewObject = CreateRule_Assigment2(.Tokens, config)

                Case 80
                    NewObject = CreateRule_Propertyassigmentlist_Comma(.Tokens, config)

                Case 81
                    NewObject = CreateRule_Propertyassigmentlist(.Tokens, config)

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
                    NewObject = CreateRule_Typename_Csv(.Tokens, config)

                ' Type occupies 96 to 100: the bare handler at 96, three handlers whose names list
                ' terminals at 97 to 99, and Type2 at 100. Indices 97 and 98 differ in name only
                ' by _Comma_Integerliteral. When the grammar's order for these rules changes, both
                ' numbers must be checked against the table rather than inferred from the names.
                Case 96
                    NewObject = CreateRule_Type(.Tokens, config)

                Case 97
                    NewObject = CreateRule_Type_Lparen_Integerliteral_Rparen(.Tokens, config)

                Case 98
                    NewObject = CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(.Tokens, config)

                Case 99
                    NewObject = CreateRule_Type_Lparenmaxrparen(.Tokens, config)

                Case 100
                    NewObject = CreateRule_Type2(.Tokens, config)

                ' Taggedsqlstm takes 101, and the bare Sqlstm run fills 102 to 109. Counting the
                ' bare name as k = 1, suffix k lies at index 101 + k, so Sqlstm8 is at 109. Two
                ' more Sqlstm handlers named after terminals follow at 110 and 111.
                Case 101
                    NewObject = CreateRule_Taggedsqlstm(.Tokens, config)

                Case 102
                    NewObject = CreateRule_Sqlstm(.Tokens, config)

                Case 103
                    NewObject = CreateRule_Sqlstm2(.Tokens, config)

                Case 104
                    NewObject = CreateRule_Sqlstm3(.Tokens, config)

                Case 105
                    NewObject = CreateRule_Sqlstm4(.Tokens, config)

                Case 106
                    NewObject = CreateRule_Sqlstm5(.Tokens, config)

                Case 107
                    NewObject = CreateRule_Sqlstm6(.Tokens, config)

                Case 108
                    NewObject = CreateRule_Sqlstm7(.Tokens, config)

                Case 109
                    NewObject = CreateRule_Sqlstm8(.Tokens, config)

                ' Indices 110 and 111 close the Sqlstm group, Actionstm then runs 112 to 116, and
                ' Query runs 117 to 119. Worked lookup: a reduction reporting 115 passes every
                ' Case above it, matches Case 115, and calls CreateRule_Actionstm4, because 112
                ' holds the bare name and 115 is three places further on.
                Case 110
                    NewObject = CreateRule_Sqlstm_Numnumnum(.Tokens, config)

                Case 111
                    NewObject = CreateRule_Sqlstm_Semi(.Tokens, config)

                Case 112
                    NewObject = CreateRule_Actionstm(.Tokens, config)

                Case 113
                    NewObject = CreateRule_Actionstm2(.Tokens, config)

                Case 114
                    NewObject = CreateRule_Actionstm3(.Tokens, config)

                Case 115
                    NewObject = CreateRule_Actionstm4(.Tokens, config)

                Case 116
                    NewObject = CreateRule_Actionstm5(.Tokens, config)

                Case 117
                    NewObject = CreateRule_Query(.Tokens, config)

                Case 118
                    NewObject = CreateRule_Query2(.Tokens, config)

                Case 119
                    NewObject = CreateRule_Query3(.Tokens, config)

                Case 120
                    NewObject = CreateRule_Selectdynamic_Selectdynamic(.Tokens, config)

                ' Dml runs from 121 to 136, from the bare name to Dml16, so suffix k sits at 120 +
                ' k. A reduction at rule 130 therefore calls CreateRule_Dml10, and Etlstm
                ' continues the pattern at 137 to 143 with suffix k at 136 + k.
                Case 121
                    NewObject = CreateRule_Dml(.Tokens, config)

                Case 122
                    NewObject = CreateRule_Dml2(.Tokens, config)

                Case 123
                    NewObject = CreateRule_Dml3(.Tokens, config)

                Case 124
                    NewObject = CreateRule_Dml4(.Tokens, config)

                Case 125
                    NewObject = CreateRule_Dml5(.Tokens, config)

                Case 126
                    NewObject = CreateRule_Dml6(.Tokens, config)

                Case 127
                    NewObject = CreateRule_Dml7(.Tokens, config)

                Case 128
                    NewObject = CreateRule_Dml8(.Tokens, config)

                Case 129
                    NewObject = CreateRule_Dml9(.Tokens, config)

                Case 130
                    NewObject = CreateRule_Dml10(.Tokens, config)

                Case 131
                    NewObject = CreateRule_Dml11(.Tokens, config)

                Case 132
                    NewObject = CreateRule_Dml12(.Tokens, config)

                Case 133
                    NewObject = CreateRule_Dml13(.Tokens, config)

                Case 134
                    NewObject = CreateRule_Dml14(.Tokens, config)

                Case 135
                    NewObject = CreateRule_Dml15(.Tokens, config)

                Case 136
                    NewObject = CreateRule_Dml16(.Tokens, config)

                Case 137
                    NewObject = CreateRule_Etlstm(.Tokens, config)

                Case 138
                    NewObject = CreateRule_Etlstm2(.Tokens, config)

                Case 139
                    NewObject = CreateRule_Etlstm3(.Tokens, config)

                Case 140
                    NewObject = CreateRule_Etlstm4(.Tokens, config)

                Case 141
                    NewObject = CreateRule_Etlstm5(.Tokens, config)

                Case 142
                    NewObject = CreateRule_Etlstm6(.Tokens, config)

                Case 143
                    NewObject = CreateRule_Etlstm7(.Tokens, config)

                ' Mergetype runs 144 to 152, with its eight handlers named after terminals first
                ' and the bare CreateRule_Mergetype last at 152. Sqlstm and Dml put the bare name
                ' first instead. In every group, whether the bare name comes first or last is
                ' fixed by rule order in the grammar table, not by anything this method does.
                Case 144
                    NewObject = CreateRule_Mergetype_Upsert(.Tokens, config)

                Case 145
                    NewObject = CreateRule_Mergetype_Clone(.Tokens, config)

                Case 146
                    NewObject = CreateRule_Mergetype_Soft_Delete(.Tokens, config)

                Case 147
                    NewObject = CreateRule_Mergetype_History(.Tokens, config)

                Case 148
                    NewObject = CreateRule_Mergetype_Upsert_All(.Tokens, config)

                Case 149
                    NewObject = CreateRule_Mergetype_Update(.Tokens, config)

                Case 150
                    NewObject = CreateRule_Mergetype_Scd1(.Tokens, config)

                Case 151
                    NewObject = CreateRule_Mergetype_Scd2(.Tokens, config)

                Case 152
                    NewObject = CreateRule_Mergetype(.Tokens, config)

                ' Development covers 153 to 163, eleven handlers with suffix k at index 152 + k,
                ' and Declarationstm follows at 164 to 166. Example: index 158 gives 158 - 152 =
                ' 6, so CreateRule_Development6 runs.
                Case 153
                    NewObject = CreateRule_Development(.Tokens, config)

                Case 154
                    NewObject = CreateRule_Development2(.Tokens, config)

                Case 155
                    NewObject = CreateRule_Development3(.Tokens, config)

                Case 156
                    NewObject = CreateRule_Development4(.Tokens, config)

                Case 157
                    NewObject = CreateRule_Development5(.Tokens, config)

                Case 158
                    NewObject = CreateRule_Development6(.Tokens, config)

                Case 159
                    NewObject = CreateRule_Development7(.Tokens, config)

                Case 160
                    NewObject = CreateRule_Development8(.Tokens, config)

                Case 161
                    NewObject = CreateRule_Development9(.Tokens, config)

                Case 162
                    NewObject = CreateRule_Development10(.Tokens, config)

                Case 163
                    NewObject = CreateRule_Development11(.Tokens, config)

                Case 164
                    NewObject = CreateRule_Declarationstm(.Tokens, config)

                Case 165
                    NewObject = CreateRule_Declarationstm2(.Tokens, config)

                Case 166
                    NewObject = CreateRule_Declarationstm3(.Tokens, config)

                ' Ddl runs 167 to 182 with suffix k at 166 + k, so Ddl16 is at 182. Createstm runs
                ' 183 to 193 with suffix k at 182 + k, so Createstm11 is at 193. A new grammar
                ' rule placed at 183 would push all of Createstm, and everything after it, up by
                ' one.
                Case 167
                    NewObject = CreateRule_Ddl(.Tokens, config)

                Case 168
                    NewObject = CreateRule_Ddl2(.Tokens, config)

                Case 169
                    NewObject = CreateRule_Ddl3(.Tokens, config)

                Case 170
                    NewObject = CreateRule_Ddl4(.Tokens, config)

                Case 171
                    NewObject = CreateRule_Ddl5(.Tokens, config)

                Case 172
                    NewObject = CreateRule_Ddl6(.Tokens, config)

                Case 173
                    NewObject = CreateRule_Ddl7(.Tokens, config)

                Case 174
                    NewObject = CreateRule_Ddl8(.Tokens, config)

                Case 175
                    NewObject = CreateRule_Ddl9(.Tokens, config)

                Case 176
                    NewObject = CreateRule_Ddl10(.Tokens, config)

                Case 177
                    NewObject = CreateRule_Ddl11(.Tokens, config)

                Case 178
                    NewObject = CreateRule_Ddl12(.Tokens, config)

                Case 179
                    NewObject = CreateRule_Ddl13(.Tokens, config)

                Case 180
                    NewObject = CreateRule_Ddl14(.Tokens, config)

                Case 181
                    NewObject = CreateRule_Ddl15(.Tokens, config)

                Case 182
                    NewObject = CreateRule_Ddl16(.Tokens, config)

                ' A handler that throws ends CreateNewObject at that call. There is no Try block
                ' around the Select, so the exception reaches the caller and NewObject is never
                ' returned. The same holds for any of the other branches in this table.
                Case 183
                    NewObject = CreateRule_Createstm(.Tokens, config)

                Case 184
                    NewObject = CreateRule_Createstm2(.Tokens, config)

                Case 185
                    NewObject = CreateRule_Createstm3(.Tokens, config)

                Case 186
                    NewObject = CreateRule_Createstm4(.Tokens, config)

                Case 187
                    NewObject = CreateRule_Createstm5(.Tokens, config)

                Case 188
                    NewObject = CreateRule_Createstm6(.Tokens, config)

                Case 189
                    NewObject = CreateRule_Createstm7(.Tokens, config)

                Case 190
                    NewObject = CreateRule_Createstm8(.Tokens, config)

                Case 191
                    NewObject = CreateRule_Createstm9(.Tokens, config)

                Case 192
                    NewObject = CreateRule_Createstm10(.Tokens, config)

                Case 193
                    NewObject = CreateRule_Createstm11(.Tokens, config)

                Case 194
                    NewObject = CreateRule_Dmlorddl(.Tokens, config)

                Case 195
                    NewObject = CreateRule_Dmlorddl2(.Tokens, config)

                Case 196
                    NewObject = CreateRule_Dmlorddl3(.Tokens, config)

                Case 197
                    NewObject = CreateRule_Freesqlstm_Sql(.Tokens, config)

                ' Indices 198 to 211 route to handlers named with Begin, Try, Catch, transaction,
                ' Commit and Rollback prefixes. Several come in named-then-bare pairs, such as 200
                ' and 201 or 202 and 203. Each member of a pair needs its own Case because the
                ' engine reports the two as distinct rule indices.
                Case 198
                    NewObject = CreateRule_Beginstm_Begin_End(.Tokens, config)

                Case 199
                    NewObject = CreateRule_Begintrystm_Begin_Try_End(.Tokens, config)

                Case 200
                    NewObject = CreateRule_Optionalcatch_Begincatch_End(.Tokens, config)

                Case 201
                    NewObject = CreateRule_Optionalcatch(.Tokens, config)

                Case 202
                    NewObject = CreateRule_Try_Try(.Tokens, config)

                Case 203
                    NewObject = CreateRule_Try(.Tokens, config)

                Case 204
                    NewObject = CreateRule_Catch_Catch(.Tokens, config)

                Case 205
                    NewObject = CreateRule_Catch(.Tokens, config)

                Case 206
                    NewObject = CreateRule_Starttransactionstm_Start_Transaction(.Tokens, config)

                Case 207
                    NewObject = CreateRule_Starttransactionstm_Begin_Transaction(.Tokens, config)

                Case 208
                    NewObject = CreateRule_Commitstm_Commit(.Tokens, config)

                Case 209
                    NewObject = CreateRule_Rollbackstm_Rollback(.Tokens, config)

                Case 210
                    NewObject = CreateRule_Transaction_Transaction(.Tokens, config)

                Case 211
                    NewObject = CreateRule_Transaction(.Tokens, config)

                ' Throwstm has two entries at 212 and 213, Raisestm one at 214, and Throwargument
                ' two at 215 and 216. Example: a rule index of 213 returns whatever
                ' CreateRule_Throwstm_Raise builds from that reduction's Tokens, working from the
                ' config the caller supplied.
                Case 212
                    NewObject = CreateRule_Throwstm_Throw(.Tokens, config)

                Case 213
                    NewObject = CreateRule_Throwstm_Raise(.Tokens, config)

                Case 214
                    NewObject = CreateRule_Raisestm_Raiserror_Lparen_Rparen(.Tokens, config)

                Case 215
                    NewObject = CreateRule_Throwargument(.Tokens, config)

                Case 216
                    NewObject = CreateRule_Throwargument2(.Tokens, config)

                Case 217
                    NewObject = CreateRule_Unionstm(.Tokens, config)

                Case 218
                    NewObject = CreateRule_Unionstm2(.Tokens, config)

                Case 219
                    NewObject = CreateRule_Union_Union_All(.Tokens, config)

                Case 220
                    NewObject = CreateRule_Union_Union(.Tokens, config)

                Case 221
                    NewObject = CreateRule_Evaluate_Evaluate(.Tokens, config)

                ' Selectstm fills 222 to 229 with mixed names: Select at 222, Select_Semi at 223,
                ' the bare name at 224, Select2 at 225, Select_Where and Select_Filter at 226 and
                ' 227, then Select3 and Select4 at 228 and 229. The digits count reuse of the
                ' Select-suffixed name, so Select4 is the fourth such name but the eighth entry.
                Case 222
                    NewObject = CreateRule_Selectstm_Select(.Tokens, config)

                Case 223
                    NewObject = CreateRule_Selectstm_Select_Semi(.Tokens, config)

                Case 224
                    NewObject = CreateRule_Selectstm(.Tokens, config)

                Case 225
                    NewObject = CreateRule_Selectstm_Select2(.Tokens, config)

                Case 226
                    NewObject = CreateRule_Selectstm_Select_Where(.Tokens, config)

                Case 227
                    NewObject = CreateRule_Selectstm_Select_Filter(.Tokens, config)

                Case 228
                    NewObject = CreateRule_Selectstm_Select3(.Tokens, config)

                Case 229
                    NewObject = CreateRule_Selectstm_Select4(.Tokens, config)

                Case 230
                    NewObject = CreateRule_Fromclause_From_Database(.Tokens, config)

                Case 231
                    NewObject = CreateRule_Fromclause_From(.Tokens, config)

                Case 232
                    NewObject = CreateRule_Fromclause_From2(.Tokens, config)

                Case 233
                    NewObject = CreateRule_Fromclause_From_Question(.Tokens, config)

                ' Optionaldatabasename runs 234 to 236 with the bare name first. Customselect at
                ' 237 to 239 and Columns at 240 and 241 are numbered runs that also start from a
                ' bare name. Example: index 238 calls CreateRule_Customselect2.
                Case 234
                    NewObject = CreateRule_Optionaldatabasename(.Tokens, config)

                Case 235
                    NewObject = CreateRule_Optionaldatabasename2(.Tokens, config)

                Case 236
                    NewObject = CreateRule_Optionaldatabasename3(.Tokens, config)

                Case 237
                    NewObject = CreateRule_Customselect(.Tokens, config)

                Case 238
                    NewObject = CreateRule_Customselect2(.Tokens, config)

                Case 239
                    NewObject = CreateRule_Customselect3(.Tokens, config)

                Case 240
                    NewObject = CreateRule_Columns(.Tokens, config)

                Case 241
                    NewObject = CreateRule_Columns2(.Tokens, config)

                Case 242
                    NewObject = CreateRule_Tag_Ltlt_Gtgt(.Tokens, config)

                Case 243
                    NewObject = CreateRule_Tag(.Tokens, config)

                Case 244
                    NewObject = CreateRule_Columnnamelist_Comma(.Tokens, config)

                Case 245
                    NewObject = CreateRule_Columnnamelist(.Tokens, config)

                Case 246
                    NewObject = CreateRule_Columnname_Identifier(.Tokens, config)

                Case 247
                    NewObject = CreateRule_Columnlist_Comma(.Tokens, config)

                Case 248
                    NewObject = CreateRule_Columnlist(.Tokens, config)

                Case 249
                    NewObject = CreateRule_Columnalias(.Tokens, config)

                Case 250
                    NewObject = CreateRule_Columnalias2(.Tokens, config)

                Case 251
                    NewObject = CreateRule_Key_Key(.Tokens, config)

                Case 252
                    NewObject = CreateRule_Key(.Tokens, config)

                ' Column spans 253 to 257 and ends with Column_Eq at 256 and Column_Eq2 at 257.
                ' One name with an added digit can thus mark two rules whose names end in the same
                ' terminals, and only the digit keeps the two handlers apart.
                Case 253
                    NewObject = CreateRule_Column(.Tokens, config)

                Case 254
                    NewObject = CreateRule_Column_Calculate(.Tokens, config)

                Case 255
                    NewObject = CreateRule_Column_Computed(.Tokens, config)

                Case 256
                    NewObject = CreateRule_Column_Eq(.Tokens, config)

                Case 257
                    NewObject = CreateRule_Column_Eq2(.Tokens, config)

                Case 258
                    NewObject = CreateRule_Simplecolumn(.Tokens, config)

                Case 259
                    NewObject = CreateRule_Simplecolumnproperties(.Tokens, config)

                Case 260
                    NewObject = CreateRule_Simplecolumnlist_Comma(.Tokens, config)

                Case 261
                    NewObject = CreateRule_Simplecolumnlist(.Tokens, config)

                Case 262
                    NewObject = CreateRule_Columnproperties(.Tokens, config)

                Case 263
                    NewObject = CreateRule_Bundle_Bundle(.Tokens, config)

                Case 264
                    NewObject = CreateRule_Bundle(.Tokens, config)

                ' Bundletype uses 265 to 269, with four named forms and the bare name last.
                ' Nomerge and Nogroup follow at 270 to 274, each with its bare handler after the
                ' named ones. Worked lookup: 271 calls CreateRule_Nomerge_Nominusmerge, and 272
                ' calls the bare CreateRule_Nomerge.
                Case 265
                    NewObject = CreateRule_Bundletype_None(.Tokens, config)

                Case 266
                    NewObject = CreateRule_Bundletype_Remove(.Tokens, config)

                Case 267
                    NewObject = CreateRule_Bundletype_Function_Identifier(.Tokens, config)

                Case 268
                    NewObject = CreateRule_Bundletype_Calculate(.Tokens, config)

                Case 269
                    NewObject = CreateRule_Bundletype(.Tokens, config)

                Case 270
                    NewObject = CreateRule_Nomerge_No_merge(.Tokens, config)

                Case 271
                    NewObject = CreateRule_Nomerge_Nominusmerge(.Tokens, config)

                Case 272
                    NewObject = CreateRule_Nomerge(.Tokens, config)

                Case 273
                    NewObject = CreateRule_Nogroup_No_group(.Tokens, config)

                Case 274
                    NewObject = CreateRule_Nogroup(.Tokens, config)

                Case 275
                    NewObject = CreateRule_Defaultcombinevalue_Defaultminusvalue(.Tokens, config)

                Case 276
                    NewObject = CreateRule_Defaultcombinevalue(.Tokens, config)

                Case 277
                    NewObject = CreateRule_Columnassigmentlist_Comma(.Tokens, config)

                Case 278
                    NewObject = CreateRule_Columnassigmentlist(.Tokens, config)

                Case 279
                    NewObject = CreateRule_Columnassigment_Eq(.Tokens, config)

                Case 280
                    NewObject = CreateRule_Restriction_All(.Tokens, config)

                Case 281
                    NewObject = CreateRule_Restriction_Distinct(.Tokens, config)

                Case 282
                    NewObject = CreateRule_Restriction(.Tokens, config)

                Case 283
                    NewObject = CreateRule_Top(.Tokens, config)

                Case 284
                    NewObject = CreateRule_Top2(.Tokens, config)

                ' Topargument runs 285 to 289 with suffix k at 284 + k. The three handlers at 290,
                ' 291 and 292 each carry Integerliteral in their names, and 293 to 298 hold
                ' Duplicates, Only, Percent and Topover. Example: index 287 maps to
                ' CreateRule_Topargument3.
                Case 285
                    NewObject = CreateRule_Topargument(.Tokens, config)

                Case 286
                    NewObject = CreateRule_Topargument2(.Tokens, config)

                Case 287
                    NewObject = CreateRule_Topargument3(.Tokens, config)

                Case 288
                    NewObject = CreateRule_Topargument4(.Tokens, config)

                Case 289
                    NewObject = CreateRule_Topargument5(.Tokens, config)

                Case 290
                    NewObject = CreateRule_Rown_Row_Integerliteral(.Tokens, config)

                Case 291
                    NewObject = CreateRule_Skipn_Skip_Integerliteral(.Tokens, config)

                Case 292
                    NewObject = CreateRule_Topn_Top_Integerliteral(.Tokens, config)

                Case 293
                    NewObject = CreateRule_Duplicates_Duplicates(.Tokens, config)

                Case 294
                    NewObject = CreateRule_Only_Only(.Tokens, config)

                Case 295
                    NewObject = CreateRule_Only(.Tokens, config)

                Case 296
                    NewObject = CreateRule_Percent_Percent(.Tokens, config)

                Case 297
                    NewObject = CreateRule_Percent(.Tokens, config)

                Case 298
                    NewObject = CreateRule_Topover(.Tokens, config)

                ' Comparestm at 299 and Combinestm at 300 have one entry each. Combineby then uses
                ' 301 to 303 with the bare name, the _By form and Combineby2 in that order.
                ' Combineoptionjointype covers 308 to 311 with four names ending in Join or
                ' Union_All.
                Case 299
                    NewObject = CreateRule_Comparestm_Compare(.Tokens, config)

                Case 300
                    NewObject = CreateRule_Combinestm_Combine(.Tokens, config)

                Case 301
                    NewObject = CreateRule_Combineby(.Tokens, config)

                Case 302
                    NewObject = CreateRule_Combineby_By(.Tokens, config)

                Case 303
                    NewObject = CreateRule_Combineby2(.Tokens, config)

                Case 304
                    NewObject = CreateRule_Calculatecombine_Calculate(.Tokens, config)

                Case 305
                    NewObject = CreateRule_Calculatecombine(.Tokens, config)

                Case 306
                    NewObject = CreateRule_Combineoptions_With(.Tokens, config)

                Case 307
                    NewObject = CreateRule_Combineoptions(.Tokens, config)

                Case 308
                    NewObject = CreateRule_Combineoptionjointype_Left_Join(.Tokens, config)

                Case 309
                    NewObject = CreateRule_Combineoptionjointype_Full_Join(.Tokens, config)

                Case 310
                    NewObject = CreateRule_Combineoptionjointype_Inner_Join(.Tokens, config)

                Case 311
                    NewObject = CreateRule_Combineoptionjointype_Union_All(.Tokens, config)

                ' Rows has four handlers at 312 to 315, followed by Celllist, Row and Rowlist.
                ' Optionalcomma at 321 and 322 gives a named and a bare form. Cell at 323 to 325
                ' places Cell_Eq between the bare name and Cell2, so Cell2 sits two indices after
                ' the bare name rather than one.
                Case 312
                    NewObject = CreateRule_Rows_Rows_Lparen_Rparen(.Tokens, config)

                Case 313
                    NewObject = CreateRule_Rows_Column(.Tokens, config)

                Case 314
                    NewObject = CreateRule_Rows_Row(.Tokens, config)

                Case 315
                    NewObject = CreateRule_Rows_Lparen_Values_Rparen_Lparen_Rparen(.Tokens, config)

                Case 316
                    NewObject = CreateRule_Celllist_Comma(.Tokens, config)

                Case 317
                    NewObject = CreateRule_Celllist(.Tokens, config)

                Case 318
                    NewObject = CreateRule_Row_Lparen_Rparen(.Tokens, config)

                Case 319
                    NewObject = CreateRule_Rowlist(.Tokens, config)

                Case 320
                    NewObject = CreateRule_Rowlist2(.Tokens, config)

                Case 321
                    NewObject = CreateRule_Optionalcomma_Comma(.Tokens, config)

                Case 322
                    NewObject = CreateRule_Optionalcomma(.Tokens, config)

                Case 323
                    NewObject = CreateRule_Cell(.Tokens, config)

                Case 324
                    NewObject = CreateRule_Cell_Eq(.Tokens, config)

                Case 325
                    NewObject = CreateRule_Cell2(.Tokens, config)

                Case 326
                    NewObject = CreateRule_Selectintegers_Integers_Between_And(.Tokens, config)

                Case 327
                    NewObject = CreateRule_Selectfile_File(.Tokens, config)

                Case 328
                    NewObject = CreateRule_Withcolumnnames_With_Column_Names(.Tokens, config)

                Case 329
                    NewObject = CreateRule_Withcolumnnames(.Tokens, config)

                Case 330
                    NewObject = CreateRule_Separator_Separator(.Tokens, config)

                Case 331
                    NewObject = CreateRule_Separator(.Tokens, config)

                Case 332
                    NewObject = CreateRule_Withstm_With(.Tokens, config)

                Case 333
                    NewObject = CreateRule_Withstm(.Tokens, config)

                Case 334
                    NewObject = CreateRule_Withlist(.Tokens, config)

                Case 335
                    NewObject = CreateRule_Withlist2(.Tokens, config)

                Case 336
                    NewObject = CreateRule_Withitem_Lparen_Rparen(.Tokens, config)

                Case 337
                    NewObject = CreateRule_Withitem_Lparen_Rparen2(.Tokens, config)

                Case 338
                    NewObject = CreateRule_Databasename_Identifier(.Tokens, config)

                Case 339
                    NewObject = CreateRule_Tablename_Identifier(.Tokens, config)

                Case 340
                    NewObject = CreateRule_Materialize_Materialize(.Tokens, config)

                Case 341
                    NewObject = CreateRule_Materialize(.Tokens, config)

                Case 342
                    NewObject = CreateRule_Materializeinto_Into(.Tokens, config)

                Case 343
                    NewObject = CreateRule_Materializeinto(.Tokens, config)

                ' Tablealias at 344 and 345 is a bare-and-2 pair. The list handlers in this
                ' stretch put the _Comma form at the lower index, as with Tablenamelist at 349 and
                ' 350 and Fromtablelist at 351 and 352. Index 353, CreateRule_Tablenameasalias, is
                ' a single entry with no partner.
                Case 344
                    NewObject = CreateRule_Tablealias(.Tokens, config)

                Case 345
                    NewObject = CreateRule_Tablealias2(.Tokens, config)

                Case 346
                    NewObject = CreateRule_Tablealiasname_Identifier(.Tokens, config)

                Case 347
                    NewObject = CreateRule_Optionaltablealiasname(.Tokens, config)

                Case 348
                    NewObject = CreateRule_Optionaltablealiasname2(.Tokens, config)

                Case 349
                    NewObject = CreateRule_Tablenamelist_Comma(.Tokens, config)

                Case 350
                    NewObject = CreateRule_Tablenamelist(.Tokens, config)

                Case 351
                    NewObject = CreateRule_Fromtablelist_Comma(.Tokens, config)

                Case 352
                    NewObject = CreateRule_Fromtablelist(.Tokens, config)

                Case 353
                    NewObject = CreateRule_Tablenameasalias(.Tokens, config)

                Case 354
                    NewObject = CreateRule_Emptyableexpressionlist(.Tokens, config)

                Case 355
                    NewObject = CreateRule_Emptyableexpressionlist2(.Tokens, config)

                Case 356
                    NewObject = CreateRule_Expressionlistoptional_Lparen_Rparen(.Tokens, config)

                Case 357
                    NewObject = CreateRule_Expressionlistoptional(.Tokens, config)

                Case 358
                    NewObject = CreateRule_Fromtable(.Tokens, config)

                ' Resultset uses 359 to 362 and alternates plain and named handlers: bare at 359,
                ' _Lparen_Rparen at 360, Resultset2 at 361 and _Union_Lparen_Rparen at 362.
                ' Subquery at 363 to 365 is a plain numbered run, so Subquery3 is at 362 + 3.
                Case 359
                    NewObject = CreateRule_Resultset(.Tokens, config)

                Case 360
                    NewObject = CreateRule_Resultset_Lparen_Rparen(.Tokens, config)

                Case 361
                    NewObject = CreateRule_Resultset2(.Tokens, config)

                Case 362
                    NewObject = CreateRule_Resultset_Union_Lparen_Rparen(.Tokens, config)

                Case 363
                    NewObject = CreateRule_Subquery(.Tokens, config)

                Case 364
                    NewObject = CreateRule_Subquery2(.Tokens, config)

                Case 365
                    NewObject = CreateRule_Subquery3(.Tokens, config)

                Case 366
                    NewObject = CreateRule_Tablefilter_Filter_Lparen_Rparen(.Tokens, config)

                Case 367
                    NewObject = CreateRule_Tablefilter(.Tokens, config)

                Case 368
                    NewObject = CreateRule_Tablecolumns_Columns_Lparen_Rparen(.Tokens, config)

                Case 369
                    NewObject = CreateRule_Tablecolumns(.Tokens, config)

                Case 370
                    NewObject = CreateRule_Optionaladd_Add(.Tokens, config)

                Case 371
                    NewObject = CreateRule_Optionaladd(.Tokens, config)

                Case 372
                    NewObject = CreateRule_Joinlist(.Tokens, config)

                Case 373
                    NewObject = CreateRule_Joinlist2(.Tokens, config)

                ' Join takes twelve consecutive indices, 374 to 385, each handler named after a
                ' terminal sequence. Worked lookup: 379 gives CreateRule_Join_Anti_Join, and 385
                ' gives CreateRule_Join_Calculate_Lparen_Rparen. Optionaljoinkeyword, Lateral,
                ' Remote and Outer then follow as named-then-bare pairs from 386 to 393.
                Case 374
                    NewObject = CreateRule_Join_Join(.Tokens, config)

                Case 375
                    NewObject = CreateRule_Join_Inner_Join(.Tokens, config)

                Case 376
                    NewObject = CreateRule_Join_Left_Join(.Tokens, config)

                Case 377
                    NewObject = CreateRule_Join_Right_Join(.Tokens, config)

                Case 378
                    NewObject = CreateRule_Join_Full_Join(.Tokens, config)

                Case 379
                    NewObject = CreateRule_Join_Anti_Join(.Tokens, config)

                Case 380
                    NewObject = CreateRule_Join_Semi_Join(.Tokens, config)

                Case 381
                    NewObject = CreateRule_Join_Cross_Join(.Tokens, config)

                Case 382
                    NewObject = CreateRule_Join_Cross_Apply(.Tokens, config)

                Case 383
                    NewObject = CreateRule_Join_Outer_Apply(.Tokens, config)

                Case 384
                    NewObject = CreateRule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen(.Tokens, config)

                Case 385
                    NewObject = CreateRule_Join_Calculate_Lparen_Rparen(.Tokens, config)

                Case 386
                    NewObject = CreateRule_Optionaljoinkeyword_Join(.Tokens, config)

                Case 387
                    NewObject = CreateRule_Optionaljoinkeyword(.Tokens, config)

                Case 388
                    NewObject = CreateRule_Lateral_Lateral(.Tokens, config)

                Case 389
                    NewObject = CreateRule_Lateral(.Tokens, config)

                Case 390
                    NewObject = CreateRule_Remote_Remote(.Tokens, config)

                Case 391
                    NewObject = CreateRule_Remote(.Tokens, config)

                Case 392
                    NewObject = CreateRule_Outer_Outer(.Tokens, config)

                Case 393
                    NewObject = CreateRule_Outer(.Tokens, config)

                Case 394
                    NewObject = CreateRule_Crossfromtable(.Tokens, config)

                Case 395
                    NewObject = CreateRule_Crossfromtable_Where_Lparen_Rparen(.Tokens, config)

                ' On has two named handlers at 396 and 397, and Optionalon has a bare pair at 398
                ' and 399. Usingdefinition, Usingoption and Option then fill 400 to 405. Every
                ' branch only forwards, so how a result is built is decided in the handler, while
                ' which handler runs is decided by the Case number here.
                Case 396
                    NewObject = CreateRule_On_On(.Tokens, config)

                Case 397
                    NewObject = CreateRule_On_Using(.Tokens, config)

                Case 398
                    NewObject = CreateRule_Optionalon(.Tokens, config)

                Case 399
                    NewObject = CreateRule_Optionalon2(.Tokens, config)

                Case 400
                    NewObject = CreateRule_Usingdefinition(.Tokens, config)

                Case 401
                    NewObject = CreateRule_Usingdefinition_Lparen_Rparen(.Tokens, config)

                Case 402
                    NewObject = CreateRule_Usingoption_Option_Lparen_Rparen(.Tokens, config)

                Case 403
                    NewObject = CreateRule_Usingoption(.Tokens, config)

                Case 404
                    NewObject = CreateRule_Option_Between(.Tokens, config)

                Case 405
                    NewObject = CreateRule_Option(.Tokens, config)

                Case 406
                    NewObject = CreateRule_Columnandaliaslist_Comma(.Tokens, config)

                Case 407
                    NewObject = CreateRule_Columnandaliaslist(.Tokens, config)

                Case 408
                    NewObject = CreateRule_Columnandalias(.Tokens, config)

                Case 409
                    NewObject = CreateRule_Optionalcolumnname(.Tokens, config)

                Case 410
                    NewObject = CreateRule_Optionalcolumnname2(.Tokens, config)

                Case 411
                    NewObject = CreateRule_Checksnowflake_Check_Snowflake(.Tokens, config)

                Case 412
                    NewObject = CreateRule_Checksnowflake(.Tokens, config)

                Case 413
                    NewObject = CreateRule_Checksnowflakelimit_Limit_Integerliteral(.Tokens, config)

                Case 414
                    NewObject = CreateRule_Checksnowflakelimit(.Tokens, config)

                Case 415
                    NewObject = CreateRule_Whenpredicate_When(.Tokens, config)

                Case 416
                    NewObject = CreateRule_Whenpredicate(.Tokens, config)

                Case 417
                    NewObject = CreateRule_Whereclause_Where(.Tokens, config)

                Case 418
                    NewObject = CreateRule_Whereclause(.Tokens, config)

                ' Groupclause has three entries at 419 to 421, the last one bare, and Orderby has
                ' a single entry at 422. Optionalorderby, Orderlist, Orderitem and Sorttype occupy
                ' 423 to 431. Example: index 430 lands on CreateRule_Sorttype_Desc, and 431 on the
                ' bare CreateRule_Sorttype.
                Case 419
                    NewObject = CreateRule_Groupclause_Group_By(.Tokens, config)

                Case 420
                    NewObject = CreateRule_Groupclause_Group_By_All(.Tokens, config)

                Case 421
                    NewObject = CreateRule_Groupclause(.Tokens, config)

                Case 422
                    NewObject = CreateRule_Orderby_Order_By(.Tokens, config)

                Case 423
                    NewObject = CreateRule_Optionalorderby(.Tokens, config)

                Case 424
                    NewObject = CreateRule_Optionalorderby2(.Tokens, config)

                Case 425
                    NewObject = CreateRule_Orderlist_Comma(.Tokens, config)

                Case 426
                    NewObject = CreateRule_Orderlist(.Tokens, config)

                Case 427
                    NewObject = CreateRule_Orderitem(.Tokens, config)

                Case 428
                    NewObject = CreateRule_Orderitem_All(.Tokens, config)

                Case 429
                    NewObject = CreateRule_Sorttype_Asc(.Tokens, config)

                Case 430
                    NewObject = CreateRule_Sorttype_Desc(.Tokens, config)

                Case 431
                    NewObject = CreateRule_Sorttype(.Tokens, config)

                Case 432
                    NewObject = CreateRule_Havingclause_Having(.Tokens, config)

                Case 433
                    NewObject = CreateRule_Havingclause(.Tokens, config)

                Case 434
                    NewObject = CreateRule_Qualifyclause_Qualify(.Tokens, config)

                Case 435
                    NewObject = CreateRule_Qualifyclause(.Tokens, config)

                ' Expressionorpredicate at 436 to 438 puts its _And and _Or forms before the bare
                ' one. Predicatelistadvanced at 439 is a single entry directly ahead of the long
                ' Predicateadvanced run.
                Case 436
                    NewObject = CreateRule_Expressionorpredicate_And(.Tokens, config)

                Case 437
                    NewObject = CreateRule_Expressionorpredicate_Or(.Tokens, config)

                Case 438
                    NewObject = CreateRule_Expressionorpredicate(.Tokens, config)

                Case 439
                    NewObject = CreateRule_Predicatelistadvanced(.Tokens, config)

                ' Predicateadvanced spans 26 indices, 440 to 465, and only 465 uses the bare name.
                ' Worked lookup: 454 calls CreateRule_Predicateadvanced_Between_And, and 460 calls
                ' CreateRule_Predicateadvanced_In_Lparen_Rparen2, the second handler with that
                ' In_Lparen_Rparen ending after the one at 458.
                Case 440
                    NewObject = CreateRule_Predicateadvanced_Eq(.Tokens, config)

                Case 441
                    NewObject = CreateRule_Predicateadvanced_Lt(.Tokens, config)

                Case 442
                    NewObject = CreateRule_Predicateadvanced_Lteq(.Tokens, config)

                Case 443
                    NewObject = CreateRule_Predicateadvanced_Gt(.Tokens, config)

                Case 444
                    NewObject = CreateRule_Predicateadvanced_Gteq(.Tokens, config)

                Case 445
                    NewObject = CreateRule_Predicateadvanced_Ltgt(.Tokens, config)

                Case 446
                    NewObject = CreateRule_Predicateadvanced_Exclameq(.Tokens, config)

                Case 447
                    NewObject = CreateRule_Predicateadvanced_Ends_With(.Tokens, config)

                Case 448
                    NewObject = CreateRule_Predicateadvanced_Starts_With(.Tokens, config)

                Case 449
                    NewObject = CreateRule_Predicateadvanced_Contains(.Tokens, config)

                Case 450
                    NewObject = CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(.Tokens, config)

                Case 451
                    NewObject = CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(.Tokens, config)

                Case 452
                    NewObject = CreateRule_Predicateadvanced_Contains_Lparen_Rparen(.Tokens, config)

                Case 453
                    NewObject = CreateRule_Predicateadvanced_Like(.Tokens, config)

                Case 454
                    NewObject = CreateRule_Predicateadvanced_Between_And(.Tokens, config)

                Case 455
                    NewObject = CreateRule_Predicateadvanced_Is_Null(.Tokens, config)

                Case 456
                    NewObject = CreateRule_Predicateadvanced_Is_Undefined(.Tokens, config)

                Case 457
                    NewObject = CreateRule_Predicateadvanced_Is_Select_all(.Tokens, config)

                Case 458
                    NewObject = CreateRule_Predicateadvanced_In_Lparen_Rparen(.Tokens, config)

                Case 459
                    NewObject = CreateRule_Predicateadvanced_In(.Tokens, config)

                Case 460
                    NewObject = CreateRule_Predicateadvanced_In_Lparen_Rparen2(.Tokens, config)

                Case 461
                    NewObject = CreateRule_Predicateadvanced_That_Lparen_Rparen(.Tokens, config)

                Case 462
                    NewObject = CreateRule_Predicateadvanced_Exists_Lparen_Rparen(.Tokens, config)

                Case 463
                    NewObject = CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(.Tokens, config)

                Case 464
                    NewObject = CreateRule_Predicateadvanced_Is_Distinct_From(.Tokens, config)

                Case 465
                    NewObject = CreateRule_Predicateadvanced(.Tokens, config)

                ' Optionaladditionallimitadvanced at 466 to 469 has _Lt, _Lteq and _Eq forms and a
                ' bare one. The same four endings reappear 53 indices later, at 519 to 522, for
                ' Optionaladditionallimit. The two groups are separate Cases, so moving one in the
                ' grammar table does not by itself move the other.
                Case 466
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Lt(.Tokens, config)

                Case 467
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Lteq(.Tokens, config)

                Case 468
                    NewObject = CreateRule_Optionaladditionallimitadvanced_Eq(.Tokens, config)

                Case 469
                    NewObject = CreateRule_Optionaladditionallimitadvanced(.Tokens, config)

                ' Exclusiveoptional at 470 and 471 is a bare-and-2 pair, while Exclusive at 472
                ' and 473 has two named forms and no bare one. Inclusive at 474 to 476 has two
                ' named forms and then a bare handler. A reduction at 476 therefore reaches
                ' CreateRule_Inclusive and not either named form.
                Case 470
                    NewObject = CreateRule_Exclusiveoptional(.Tokens, config)

                Case 471
                    NewObject = CreateRule_Exclusiveoptional2(.Tokens, config)

                Case 472
                    NewObject = CreateRule_Exclusive_Exclusive(.Tokens, config)

                Case 473
                    NewObject = CreateRule_Exclusive_Excl(.Tokens, config)

                Case 474
                    NewObject = CreateRule_Inclusive_Inclusive(.Tokens, config)

                Case 475
                    NewObject = CreateRule_Inclusive_Incl(.Tokens, config)

                Case 476
                    NewObject = CreateRule_Inclusive(.Tokens, config)

                ' Expressionadvanced spans 477 to 480, with the bare name third at 479 and _Times
                ' last at 480. Multexpressionadvanced and Unaryexpadvanced follow at 481 to 488,
                ' each ending with its bare handler.
                Case 477
                    NewObject = CreateRule_Expressionadvanced_Plus(.Tokens, config)

                Case 478
                    NewObject = CreateRule_Expressionadvanced_Minus(.Tokens, config)

                Case 479
                    NewObject = CreateRule_Expressionadvanced(.Tokens, config)

                Case 480
                    NewObject = CreateRule_Expressionadvanced_Times(.Tokens, config)

                Case 481
                    NewObject = CreateRule_Multexpressionadvanced_Times(.Tokens, config)

                Case 482
                    NewObject = CreateRule_Multexpressionadvanced_Div(.Tokens, config)

                Case 483
                    NewObject = CreateRule_Multexpressionadvanced_Percent(.Tokens, config)

                Case 484
                    NewObject = CreateRule_Multexpressionadvanced(.Tokens, config)

                Case 485
                    NewObject = CreateRule_Unaryexpadvanced_Minus(.Tokens, config)

                Case 486
                    NewObject = CreateRule_Unaryexpadvanced_Plus(.Tokens, config)

                Case 487
                    NewObject = CreateRule_Unaryexpadvanced_Tilde(.Tokens, config)

                Case 488
                    NewObject = CreateRule_Unaryexpadvanced(.Tokens, config)

                Case 489
                    NewObject = CreateRule_Predicateconcat_And(.Tokens, config)

                Case 490
                    NewObject = CreateRule_Predicateconcat_Or(.Tokens, config)

                Case 491
                    NewObject = CreateRule_Predicateconcat(.Tokens, config)

                Case 492
                    NewObject = CreateRule_Not_Not(.Tokens, config)

                Case 493
                    NewObject = CreateRule_Not(.Tokens, config)

                ' Predicate spans 494 to 518, 25 handlers, with the bare name last at 518. It
                ' lines up with the Predicateadvanced run name for name, except that it has no
                ' Is_In_Lparen_Rparen handler. The gap between matching names is 54 up to
                ' Exists_Lparen_Rparen (462 versus 516) and 53 from Is_Distinct_From onward (464
                ' versus 517).
                Case 494
                    NewObject = CreateRule_Predicate_Eq(.Tokens, config)

                Case 495
                    NewObject = CreateRule_Predicate_Lt(.Tokens, config)

                Case 496
                    NewObject = CreateRule_Predicate_Lteq(.Tokens, config)

                Case 497
                    NewObject = CreateRule_Predicate_Gt(.Tokens, config)

                Case 498
                    NewObject = CreateRule_Predicate_Gteq(.Tokens, config)

                Case 499
                    NewObject = CreateRule_Predicate_Ltgt(.Tokens, config)

                Case 500
                    NewObject = CreateRule_Predicate_Exclameq(.Tokens, config)

                Case 501
                    NewObject = CreateRule_Predicate_Ends_With(.Tokens, config)

                Case 502
                    NewObject = CreateRule_Predicate_Starts_With(.Tokens, config)

                Case 503
                    NewObject = CreateRule_Predicate_Contains(.Tokens, config)

                Case 504
                    NewObject = CreateRule_Predicate_Ends_With_Lparen_Rparen(.Tokens, config)

                Case 505
                    NewObject = CreateRule_Predicate_Starts_With_Lparen_Rparen(.Tokens, config)

                Case 506
                    NewObject = CreateRule_Predicate_Contains_Lparen_Rparen(.Tokens, config)

                Case 507
                    NewObject = CreateRule_Predicate_Like(.Tokens, config)

                Case 508
                    NewObject = CreateRule_Predicate_Between_And(.Tokens, config)

                Case 509
                    NewObject = CreateRule_Predicate_Is_Null(.Tokens, config)

                Case 510
                    NewObject = CreateRule_Predicate_Is_Undefined(.Tokens, config)

                Case 511
                    NewObject = CreateRule_Predicate_Is_Select_all(.Tokens, config)

                Case 512
                    NewObject = CreateRule_Predicate_In_Lparen_Rparen(.Tokens, config)

                Case 513
                    NewObject = CreateRule_Predicate_In(.Tokens, config)

                Case 514
                    NewObject = CreateRule_Predicate_In_Lparen_Rparen2(.Tokens, config)

                Case 515
                    NewObject = CreateRule_Predicate_That_Lparen_Rparen(.Tokens, config)

                Case 516
                    NewObject = CreateRule_Predicate_Exists_Lparen_Rparen(.Tokens, config)

                Case 517
                    NewObject = CreateRule_Predicate_Is_Distinct_From(.Tokens, config)

                Case 518
                    NewObject = CreateRule_Predicate(.Tokens, config)

                Case 519
                    NewObject = CreateRule_Optionaladditionallimit_Lt(.Tokens, config)

                Case 520
                    NewObject = CreateRule_Optionaladditionallimit_Lteq(.Tokens, config)

                Case 521
                    NewObject = CreateRule_Optionaladditionallimit_Eq(.Tokens, config)

                Case 522
                    NewObject = CreateRule_Optionaladditionallimit(.Tokens, config)

                Case 523
                    NewObject = CreateRule_Thatsubquery(.Tokens, config)

                Case 524
                    NewObject = CreateRule_Thatsubquery2(.Tokens, config)

                ' Expressionlist at 525 and 526, Expression at 527 to 529, Multexpression at 530
                ' to 533 and Unaryexp at 534 to 537 line up name for name with the advanced groups
                ' above, with one difference. Expression has no _Times handler, so it uses three
                ' indices where Expressionadvanced uses four.
                Case 525
                    NewObject = CreateRule_Expressionlist_Comma(.Tokens, config)

                Case 526
                    NewObject = CreateRule_Expressionlist(.Tokens, config)

                Case 527
                    NewObject = CreateRule_Expression_Plus(.Tokens, config)

                Case 528
                    NewObject = CreateRule_Expression_Minus(.Tokens, config)

                Case 529
                    NewObject = CreateRule_Expression(.Tokens, config)

                Case 530
                    NewObject = CreateRule_Multexpression_Times(.Tokens, config)

                Case 531
                    NewObject = CreateRule_Multexpression_Div(.Tokens, config)

                Case 532
                    NewObject = CreateRule_Multexpression_Percent(.Tokens, config)

                Case 533
                    NewObject = CreateRule_Multexpression(.Tokens, config)

                Case 534
                    NewObject = CreateRule_Unaryexp_Minus(.Tokens, config)

                Case 535
                    NewObject = CreateRule_Unaryexp_Plus(.Tokens, config)

                Case 536
                    NewObject = CreateRule_Unaryexp_Tilde(.Tokens, config)

                Case 537
                    NewObject = CreateRule_Unaryexp(.Tokens, config)

                Case 538
                    NewObject = CreateRule_Collation_Collate(.Tokens, config)

                Case 539
                    NewObject = CreateRule_Optionalcollation(.Tokens, config)

                Case 540
                    NewObject = CreateRule_Optionalcollation2(.Tokens, config)

                Case 541
                    NewObject = CreateRule_Collationname_Identifier(.Tokens, config)

                Case 542
                    NewObject = CreateRule_Collationname_Default(.Tokens, config)

                Case 543
                    NewObject = CreateRule_Columnfilterclause_Where_Lparen_Rparen(.Tokens, config)

                Case 544
                    NewObject = CreateRule_Columnfilterclause_Case_Lparen_Rparen(.Tokens, config)

                Case 545
                    NewObject = CreateRule_Columnfilterclause_Filter_Lparen_Rparen(.Tokens, config)

                Case 546
                    NewObject = CreateRule_Columnfilterclause(.Tokens, config)

                Case 547
                    NewObject = CreateRule_Additionaltable_Using_Lparen_Rparen(.Tokens, config)

                Case 548
                    NewObject = CreateRule_Additionaltable(.Tokens, config)

                Case 549
                    NewObject = CreateRule_Emptyableexpressionorpredicatelist(.Tokens, config)

                Case 550
                    NewObject = CreateRule_Emptyableexpressionorpredicatelist2(.Tokens, config)

                ' Expressionorpredicatelist puts the bare handler at 551 before the _Comma form at
                ' 552, the opposite order to Expressionlist at 525 and 526. When carrying a change
                ' from one list group to the other, each number has to be checked rather than
                ' assuming the same order.
                Case 551
                    NewObject = CreateRule_Expressionorpredicatelist(.Tokens, config)

                Case 552
                    NewObject = CreateRule_Expressionorpredicatelist_Comma(.Tokens, config)

                ' Specialfunction runs 553 to 559. Indices 555 and 558 differ only by the digit
                ' after _Lparen_Rparen, and 556 and 557 differ by one _Comma. Specialfunctionname
                ' then has three entries at 560 to 562.
                Case 553
                    NewObject = CreateRule_Specialfunction_Cast_Lparen_As_Rparen(.Tokens, config)

                Case 554
                    NewObject = CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(.Tokens, config)

                Case 555
                    NewObject = CreateRule_Specialfunction_Lparen_Rparen(.Tokens, config)

                Case 556
                    NewObject = CreateRule_Specialfunction_Lparen_Comma_Rparen(.Tokens, config)

                Case 557
                    NewObject = CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(.Tokens, config)

                Case 558
                    NewObject = CreateRule_Specialfunction_Lparen_Rparen2(.Tokens, config)

                Case 559
                    NewObject = CreateRule_Specialfunction(.Tokens, config)

                Case 560
                    NewObject = CreateRule_Specialfunctionname_Left(.Tokens, config)

                Case 561
                    NewObject = CreateRule_Specialfunctionname_Right(.Tokens, config)

                Case 562
                    NewObject = CreateRule_Specialfunctionname_Replace(.Tokens, config)

                Case 563
                    NewObject = CreateRule_Optionalover(.Tokens, config)

                Case 564
                    NewObject = CreateRule_Optionalover2(.Tokens, config)

                Case 565
                    NewObject = CreateRule_Over_Over_Lparen_Rparen(.Tokens, config)

                Case 566
                    NewObject = CreateRule_Overdefinition(.Tokens, config)

                Case 567
                    NewObject = CreateRule_Dbfunction(.Tokens, config)

                Case 568
                    NewObject = CreateRule_Dbfunction2(.Tokens, config)

                Case 569
                    NewObject = CreateRule_String_agg_String_agg_Lparen_Rparen(.Tokens, config)

                Case 570
                    NewObject = CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(.Tokens, config)

                Case 571
                    NewObject = CreateRule_Withingroup(.Tokens, config)

                Case 572
                    NewObject = CreateRule_Partitionlist(.Tokens, config)

                Case 573
                    NewObject = CreateRule_Partitionlist2(.Tokens, config)

                Case 574
                    NewObject = CreateRule_Partitionlist3(.Tokens, config)

                Case 575
                    NewObject = CreateRule_Partitionword_Partition(.Tokens, config)

                Case 576
                    NewObject = CreateRule_Optionalby_By(.Tokens, config)

                Case 577
                    NewObject = CreateRule_Optionalby(.Tokens, config)

                ' Framing uses 578 to 583, with the bare handler first and Framing2 last.
                ' Frametype, Framerange, Start and Between sit at 584 to 589, and Bound covers 590
                ' to 594 with five handlers named after terminal sequences. Example: index 592
                ' gives CreateRule_Bound_Current_Row.
                Case 578
                    NewObject = CreateRule_Framing(.Tokens, config)

                Case 579
                    NewObject = CreateRule_Framing_Previous_Rows(.Tokens, config)

                Case 580
                    NewObject = CreateRule_Framing_All_Rows(.Tokens, config)

                Case 581
                    NewObject = CreateRule_Framing_Next_Row(.Tokens, config)

                Case 582
                    NewObject = CreateRule_Framing_Previous_Row(.Tokens, config)

                Case 583
                    NewObject = CreateRule_Framing2(.Tokens, config)

                Case 584
                    NewObject = CreateRule_Frametype_Rows(.Tokens, config)

                Case 585
                    NewObject = CreateRule_Frametype_Range(.Tokens, config)

                Case 586
                    NewObject = CreateRule_Framerange(.Tokens, config)

                Case 587
                    NewObject = CreateRule_Framerange2(.Tokens, config)

                Case 588
                    NewObject = CreateRule_Start(.Tokens, config)

                Case 589
                    NewObject = CreateRule_Between_Between_And(.Tokens, config)

                Case 590
                    NewObject = CreateRule_Bound_Unbounded_Preceding(.Tokens, config)

                Case 591
                    NewObject = CreateRule_Bound_Integerliteral_Preceding(.Tokens, config)

                Case 592
                    NewObject = CreateRule_Bound_Current_Row(.Tokens, config)

                Case 593
                    NewObject = CreateRule_Bound_Integerliteral_Following(.Tokens, config)

                Case 594
                    NewObject = CreateRule_Bound_Unbounded_Following(.Tokens, config)

                ' Case has four entries at 595 to 598: one ending _Case_End and three starting
                ' _Iflparen. The three differ by how many _Comma parts the name carries: none at
                ' 596, one at 597, two at 598. Casetype, Casewhenlist, Casewhen and Caseelse fill
                ' 599 to 606.
                Case 595
                    NewObject = CreateRule_Case_Case_End(.Tokens, config)

                Case 596
                    NewObject = CreateRule_Case_Iflparen_Rparen(.Tokens, config)

                Case 597
                    NewObject = CreateRule_Case_Iflparen_Comma_Rparen(.Tokens, config)

                Case 598
                    NewObject = CreateRule_Case_Iflparen_Comma_Comma_Rparen(.Tokens, config)

                Case 599
                    NewObject = CreateRule_Casetype(.Tokens, config)

                Case 600
                    NewObject = CreateRule_Casetype2(.Tokens, config)

                Case 601
                    NewObject = CreateRule_Casewhenlist(.Tokens, config)

                Case 602
                    NewObject = CreateRule_Casewhenlist2(.Tokens, config)

                Case 603
                    NewObject = CreateRule_Casewhen_When_Then(.Tokens, config)

                Case 604
                    NewObject = CreateRule_Casewhen_Value_When(.Tokens, config)

                Case 605
                    NewObject = CreateRule_Caseelse_Else(.Tokens, config)

                Case 606
                    NewObject = CreateRule_Caseelse(.Tokens, config)

                Case 607
                    NewObject = CreateRule_Tdfunctionname_Td(.Tokens, config)

                Case 608
                    NewObject = CreateRule_Tdfunctionname_Ytd(.Tokens, config)

                Case 609
                    NewObject = CreateRule_Tdfunctionname_Qtd(.Tokens, config)

                Case 610
                    NewObject = CreateRule_Tdfunctionname_Mtd(.Tokens, config)

                ' Iiffunction holds six named handlers at 611 to 616 and no bare form, so no
                ' reduction in this group falls back to a shared handler. Each of the six indices
                ' must appear here, or its reduction returns Nothing.
                Case 611
                    NewObject = CreateRule_Iiffunction_Iif(.Tokens, config)

                Case 612
                    NewObject = CreateRule_Iiffunction_Sumif(.Tokens, config)

                Case 613
                    NewObject = CreateRule_Iiffunction_Maxif(.Tokens, config)

                Case 614
                    NewObject = CreateRule_Iiffunction_Minif(.Tokens, config)

                Case 615
                    NewObject = CreateRule_Iiffunction_Countif(.Tokens, config)

                Case 616
                    NewObject = CreateRule_Iiffunction_Avgif(.Tokens, config)

                Case 617
                    NewObject = CreateRule_Style_Comma_Integerliteral(.Tokens, config)

                Case 618
                    NewObject = CreateRule_Style_Comma(.Tokens, config)

                Case 619
                    NewObject = CreateRule_Style(.Tokens, config)

                ' Functionargumentsoptional is a pair at 620 and 621, Functionarguments a single
                ' entry at 622, and Distinct a pair at 623 and 624. Argumentlist at 625 to 627
                ' puts _Comma first, then the bare name and Argumentlist2. Example: index 627
                ' calls CreateRule_Argumentlist2.
                Case 620
                    NewObject = CreateRule_Functionargumentsoptional(.Tokens, config)

                Case 621
                    NewObject = CreateRule_Functionargumentsoptional2(.Tokens, config)

                Case 622
                    NewObject = CreateRule_Functionarguments_Lparen_Rparen(.Tokens, config)

                Case 623
                    NewObject = CreateRule_Distinct_Distinct(.Tokens, config)

                Case 624
                    NewObject = CreateRule_Distinct(.Tokens, config)

                Case 625
                    NewObject = CreateRule_Argumentlist_Comma(.Tokens, config)

                Case 626
                    NewObject = CreateRule_Argumentlist(.Tokens, config)

                Case 627
                    NewObject = CreateRule_Argumentlist2(.Tokens, config)

                Case 628
                    NewObject = CreateRule_Argumentitem(.Tokens, config)

                Case 629
                    NewObject = CreateRule_Argumentitem_Eq(.Tokens, config)

                Case 630
                    NewObject = CreateRule_Windowargument(.Tokens, config)

                Case 631
                    NewObject = CreateRule_Foreachclause_For_Each(.Tokens, config)

                Case 632
                    NewObject = CreateRule_Foreachclause(.Tokens, config)

                Case 633
                    NewObject = CreateRule_Soloifstm_If(.Tokens, config)

                Case 634
                    NewObject = CreateRule_Ifelsestm_If(.Tokens, config)

                Case 635
                    NewObject = CreateRule_Else_Else(.Tokens, config)

                Case 636
                    NewObject = CreateRule_Else(.Tokens, config)

                Case 637
                    NewObject = CreateRule_Whilestm_While(.Tokens, config)

                Case 638
                    NewObject = CreateRule_Breakstm_Break(.Tokens, config)

                ' From 639 to 654 most statements are single entries. The multi-entry groups are
                ' Insertvalues at 643 and 644, Insertoverwritestm at 647 and 648, and the three
                ' Updatestm handlers at 650 to 652. Worked lookup: 648 calls
                ' CreateRule_Insertoverwritestm_Deleteandinsert, not the Insert_Overwrite handler
                ' at 647.
                Case 639
                    NewObject = CreateRule_Deletefromstm_Delete_From(.Tokens, config)

                Case 640
                    NewObject = CreateRule_Deleteetlstm_Delete(.Tokens, config)

                Case 641
                    NewObject = CreateRule_Truncatestm_Truncate_Table(.Tokens, config)

                Case 642
                    NewObject = CreateRule_Insertansistm_Insert(.Tokens, config)

                Case 643
                    NewObject = CreateRule_Insertvalues_Values_Lparen_Rparen(.Tokens, config)

                Case 644
                    NewObject = CreateRule_Insertvalues(.Tokens, config)

                Case 645
                    NewObject = CreateRule_Insertrawstm_Insert_Raw(.Tokens, config)

                Case 646
                    NewObject = CreateRule_Insertifnewstm_Insert_If_New(.Tokens, config)

                Case 647
                    NewObject = CreateRule_Insertoverwritestm_Insert_Overwrite(.Tokens, config)

                Case 648
                    NewObject = CreateRule_Insertoverwritestm_Deleteandinsert(.Tokens, config)

                Case 649
                    NewObject = CreateRule_Updatesetstm_Update_Set(.Tokens, config)

                Case 650
                    NewObject = CreateRule_Updatestm_Update(.Tokens, config)

                Case 651
                    NewObject = CreateRule_Updatestm_Updateall(.Tokens, config)

                Case 652
                    NewObject = CreateRule_Updatestm_Updatehistory(.Tokens, config)

                Case 653
                    NewObject = CreateRule_Mergeansistm_Merge_Using_On(.Tokens, config)

                Case 654
                    NewObject = CreateRule_Mergestm_Merge(.Tokens, config)

                ' Etlbasicoptions at 655 and Etlinsertbasicoptions at 656 are single bare entries.
                ' Each group from 657 to 668 then takes exactly two indices. Example: 663 calls
                ' CreateRule_Noaudit_No_audit, and 664 the bare CreateRule_Noaudit.
                Case 655
                    NewObject = CreateRule_Etlbasicoptions(.Tokens, config)

                Case 656
                    NewObject = CreateRule_Etlinsertbasicoptions(.Tokens, config)

                Case 657
                    NewObject = CreateRule_Optionalkey(.Tokens, config)

                Case 658
                    NewObject = CreateRule_Optionalkey2(.Tokens, config)

                Case 659
                    NewObject = CreateRule_Keycolumns_Key_Lparen_Rparen(.Tokens, config)

                Case 660
                    NewObject = CreateRule_Keycolumns_Key(.Tokens, config)

                Case 661
                    NewObject = CreateRule_Optionalidentity_Lparen_Rparen(.Tokens, config)

                Case 662
                    NewObject = CreateRule_Optionalidentity(.Tokens, config)

                Case 663
                    NewObject = CreateRule_Noaudit_No_audit(.Tokens, config)

                Case 664
                    NewObject = CreateRule_Noaudit(.Tokens, config)

                Case 665
                    NewObject = CreateRule_Nobk_No_bk(.Tokens, config)

                Case 666
                    NewObject = CreateRule_Nobk(.Tokens, config)

                Case 667
                    NewObject = CreateRule_Noalter_No_alter(.Tokens, config)

                Case 668
                    NewObject = CreateRule_Noalter(.Tokens, config)

                Case 669
                    NewObject = CreateRule_Tableasalias(.Tokens, config)

                Case 670
                    NewObject = CreateRule_Tableasalias_As(.Tokens, config)

                ' Indices 671 to 678 come as named-then-bare pairs, while 679 and 680 are both
                ' named. A reduction at 678 therefore reaches the bare
                ' CreateRule_Whennotmatchedbysource, while 677 reaches the named one.
                Case 671
                    NewObject = CreateRule_Whenmatched_Whenmatched_Then_Update_Set(.Tokens, config)

                Case 672
                    NewObject = CreateRule_Whenmatched(.Tokens, config)

                Case 673
                    NewObject = CreateRule_Whenmatchedand_And(.Tokens, config)

                Case 674
                    NewObject = CreateRule_Whenmatchedand(.Tokens, config)

                Case 675
                    NewObject = CreateRule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen(.Tokens, config)

                Case 676
                    NewObject = CreateRule_Whennotmatched(.Tokens, config)

                Case 677
                    NewObject = CreateRule_Whennotmatchedbysource_Whennotmatchedbysource_Then(.Tokens, config)

                Case 678
                    NewObject = CreateRule_Whennotmatchedbysource(.Tokens, config)

                Case 679
                    NewObject = CreateRule_Whennotmatchedbysourceaction_Update_Set(.Tokens, config)

                Case 680
                    NewObject = CreateRule_Whennotmatchedbysourceaction_Delete(.Tokens, config)

                Case 681
                    NewObject = CreateRule_All_All(.Tokens, config)

                Case 682
                    NewObject = CreateRule_All(.Tokens, config)

                Case 683
                    NewObject = CreateRule_Into_Into(.Tokens, config)

                Case 684
                    NewObject = CreateRule_Into(.Tokens, config)

                Case 685
                    NewObject = CreateRule_Partition_Partition_Lparen_Rparen(.Tokens, config)

                Case 686
                    NewObject = CreateRule_Optionalpartition(.Tokens, config)

                Case 687
                    NewObject = CreateRule_Optionalpartition2(.Tokens, config)

                Case 688
                    NewObject = CreateRule_Optionalfrom_From(.Tokens, config)

                Case 689
                    NewObject = CreateRule_Optionalfrom(.Tokens, config)

                Case 690
                    NewObject = CreateRule_Source(.Tokens, config)

                Case 691
                    NewObject = CreateRule_Source_Lparen_Rparen(.Tokens, config)

                Case 692
                    NewObject = CreateRule_Source2(.Tokens, config)

                ' Indices 693 to 712 are mostly one Case per name. Viewcontent at 698 and 699,
                ' Extendedpropertyvalue at 703 to 705 and Extendedpropertytarget at 706 to 709 are
                ' the groups here with more than one entry. Example: index 708 calls
                ' CreateRule_Extendedpropertytarget_Column_Lparen_Rparen.
                Case 693
                    NewObject = CreateRule_Declarevirtualprocedure_Declare_Virtual_Procedure(.Tokens, config)

                Case 694
                    NewObject = CreateRule_Declarevirtualview_Declare_Virtual_View(.Tokens, config)

                Case 695
                    NewObject = CreateRule_Dropviewstm_Drop_View(.Tokens, config)

                Case 696
                    NewObject = CreateRule_Createviewstm_Create_View(.Tokens, config)

                Case 697
                    NewObject = CreateRule_View(.Tokens, config)

                Case 698
                    NewObject = CreateRule_Viewcontent(.Tokens, config)

                Case 699
                    NewObject = CreateRule_Viewcontent2(.Tokens, config)

                Case 700
                    NewObject = CreateRule_Viewname_Identifier(.Tokens, config)

                Case 701
                    NewObject = CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On(.Tokens, config)

                Case 702
                    NewObject = CreateRule_Createextendedpropertystm_Create_Extended_Property_On(.Tokens, config)

                Case 703
                    NewObject = CreateRule_Extendedpropertyvalue_As(.Tokens, config)

                Case 704
                    NewObject = CreateRule_Extendedpropertyvalue(.Tokens, config)

                Case 705
                    NewObject = CreateRule_Extendedpropertyvalue2(.Tokens, config)

                Case 706
                    NewObject = CreateRule_Extendedpropertytarget_Procedure(.Tokens, config)

                Case 707
                    NewObject = CreateRule_Extendedpropertytarget_Table(.Tokens, config)

                Case 708
                    NewObject = CreateRule_Extendedpropertytarget_Column_Lparen_Rparen(.Tokens, config)

                Case 709
                    NewObject = CreateRule_Extendedpropertytarget_Database(.Tokens, config)

                Case 710
                    NewObject = CreateRule_Extendedpropertyname_Identifier(.Tokens, config)

                ' Procedure-prefixed handlers run from 711 to 722. Procedurebody at 716 to 718 is
                ' numbered from its bare name, so Procedurebody3 is at 715 + 3. Procedurename has
                ' an _Identifier form at 721 and a _Load form at 722.
                Case 711
                    NewObject = CreateRule_Dropprocedurestm_Drop_Procedure(.Tokens, config)

                Case 712
                    NewObject = CreateRule_Createprocedurestm_Create_Procedure(.Tokens, config)

                Case 713
                    NewObject = CreateRule_Procedure(.Tokens, config)

                Case 714
                    NewObject = CreateRule_Optionalprocedurename(.Tokens, config)

                Case 715
                    NewObject = CreateRule_Optionalprocedurename2(.Tokens, config)

                Case 716
                    NewObject = CreateRule_Procedurebody(.Tokens, config)

                Case 717
                    NewObject = CreateRule_Procedurebody2(.Tokens, config)

                Case 718
                    NewObject = CreateRule_Procedurebody3(.Tokens, config)

                Case 719
                    NewObject = CreateRule_Procedureparams_Lparen_Rparen(.Tokens, config)

                Case 720
                    NewObject = CreateRule_Procedureparams(.Tokens, config)

                Case 721
                    NewObject = CreateRule_Procedurename_Identifier(.Tokens, config)

                Case 722
                    NewObject = CreateRule_Procedurename_Load(.Tokens, config)

                Case 723
                    NewObject = CreateRule_Functionname_Identifier(.Tokens, config)

                Case 724
                    NewObject = CreateRule_Withoutlogger_Without_Logger(.Tokens, config)

                Case 725
                    NewObject = CreateRule_Withoutlogger(.Tokens, config)

                Case 726
                    NewObject = CreateRule_Parameterlist_Comma(.Tokens, config)

                Case 727
                    NewObject = CreateRule_Parameterlist(.Tokens, config)

                Case 728
                    NewObject = CreateRule_Parameterlist2(.Tokens, config)

                Case 729
                    NewObject = CreateRule_Typelist_Comma(.Tokens, config)

                Case 730
                    NewObject = CreateRule_Typelist(.Tokens, config)

                Case 731
                    NewObject = CreateRule_Typelist2(.Tokens, config)

                Case 732
                    NewObject = CreateRule_Optionaltypelist_Lparen_Rparen(.Tokens, config)

                Case 733
                    NewObject = CreateRule_Optionaltypelist(.Tokens, config)

                Case 734
                    NewObject = CreateRule_Optionalreturns_Returns(.Tokens, config)

                Case 735
                    NewObject = CreateRule_Optionalreturns(.Tokens, config)

                ' Parameter at 736 and 737, Output at 738 to 740, As at 741 to 743 and
                ' Defaultvalue at 744 and 745 each end with a bare or numbered form. Function has
                ' two named entries at 748 and 749 whose names differ only by a trailing _Table.
                Case 736
                    NewObject = CreateRule_Parameter(.Tokens, config)

                Case 737
                    NewObject = CreateRule_Parameter2(.Tokens, config)

                Case 738
                    NewObject = CreateRule_Output_Out(.Tokens, config)

                Case 739
                    NewObject = CreateRule_Output_Output(.Tokens, config)

                Case 740
                    NewObject = CreateRule_Output(.Tokens, config)

                Case 741
                    NewObject = CreateRule_As_As(.Tokens, config)

                Case 742
                    NewObject = CreateRule_As_Is(.Tokens, config)

                Case 743
                    NewObject = CreateRule_As(.Tokens, config)

                Case 744
                    NewObject = CreateRule_Defaultvalue_Eq(.Tokens, config)

                Case 745
                    NewObject = CreateRule_Defaultvalue(.Tokens, config)

                Case 746
                    NewObject = CreateRule_Dropfunctionstm_Drop_Function(.Tokens, config)

                Case 747
                    NewObject = CreateRule_Createfunctionstm_Create_Function(.Tokens, config)

                Case 748
                    NewObject = CreateRule_Function_Lparen_Rparen_Returns(.Tokens, config)

                Case 749
                    NewObject = CreateRule_Function_Lparen_Rparen_Returns_Table(.Tokens, config)

                Case 750
                    NewObject = CreateRule_Returnstm_Return(.Tokens, config)

                Case 751
                    NewObject = CreateRule_Returnstm_Return2(.Tokens, config)

                Case 752
                    NewObject = CreateRule_Functionbody(.Tokens, config)

                Case 753
                    NewObject = CreateRule_Functionbody2(.Tokens, config)

                Case 754
                    NewObject = CreateRule_Functionbody3(.Tokens, config)

                ' Logger-related handlers take 755 to 774. Default is at 757 and 758, Clausetype
                ' is numbered 1 to 4 at 765 to 768, and 769 to 774 are six single entries, one per
                ' name. Example: index 771 calls CreateRule_Statementinit_Statement.
                Case 755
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
                    NewObject = CreateRule_Declarestm_Declare(.Tokens, config)

                ' Variabledeclaration has three entries at 776 to 778, the last two ending _Eq and
                ' _Eq2. Onoff at 781 to 783 and Setstm at 784 and 785 follow. Worked lookup: 782
                ' calls CreateRule_Onoff_Off, and 783 the bare CreateRule_Onoff.
                Case 776
                    NewObject = CreateRule_Variabledeclaration(.Tokens, config)

                Case 777
                    NewObject = CreateRule_Variabledeclaration_Eq(.Tokens, config)

                Case 778
                    NewObject = CreateRule_Variabledeclaration_Eq2(.Tokens, config)

                Case 779
                    NewObject = CreateRule_Variabledeclarationlist_Comma(.Tokens, config)

                Case 780
                    NewObject = CreateRule_Variabledeclarationlist(.Tokens, config)

                Case 781
                    NewObject = CreateRule_Onoff_On(.Tokens, config)

                Case 782
                    NewObject = CreateRule_Onoff_Off(.Tokens, config)

                Case 783
                    NewObject = CreateRule_Onoff(.Tokens, config)

                Case 784
                    NewObject = CreateRule_Setstm_Set(.Tokens, config)

                Case 785
                    NewObject = CreateRule_Setstm_Set2(.Tokens, config)

                Case 786
                    NewObject = CreateRule_Variablename_Identifier(.Tokens, config)

                Case 787
                    NewObject = CreateRule_Executestm(.Tokens, config)

                Case 788
                    NewObject = CreateRule_Executestm_Eq(.Tokens, config)

                Case 789
                    NewObject = CreateRule_Executeword_Execute(.Tokens, config)

                Case 790
                    NewObject = CreateRule_Executeword_Exec(.Tokens, config)

                Case 791
                    NewObject = CreateRule_Execparams_Comma(.Tokens, config)

                Case 792
                    NewObject = CreateRule_Execparams(.Tokens, config)

                Case 793
                    NewObject = CreateRule_Execparams2(.Tokens, config)

                Case 794
                    NewObject = CreateRule_Execparam(.Tokens, config)

                Case 795
                    NewObject = CreateRule_Execparam_Eq(.Tokens, config)

                ' Createtablestm has two entries at 796 and 797 whose names differ only by
                ' _Lparen_Rparen. The groups from 799 to 805 give named forms followed by a bare
                ' one, so a reduction at 801 reaches the bare CreateRule_Oralterorreplace.
                Case 796
                    NewObject = CreateRule_Createtablestm_Create_Table_Lparen_Rparen(.Tokens, config)

                Case 797
                    NewObject = CreateRule_Createtablestm_Create_Table(.Tokens, config)

                Case 798
                    NewObject = CreateRule_Droptablestm_Drop_Table(.Tokens, config)

                Case 799
                    NewObject = CreateRule_Oralterorreplace_Or_Alter(.Tokens, config)

                Case 800
                    NewObject = CreateRule_Oralterorreplace_Or_Replace(.Tokens, config)

                Case 801
                    NewObject = CreateRule_Oralterorreplace(.Tokens, config)

                Case 802
                    NewObject = CreateRule_Ifexists_If_Exists(.Tokens, config)

                Case 803
                    NewObject = CreateRule_Ifexists(.Tokens, config)

                Case 804
                    NewObject = CreateRule_Ifnotexists_If_Not_Exists(.Tokens, config)

                Case 805
                    NewObject = CreateRule_Ifnotexists(.Tokens, config)

                ' Createcolumnlist is at 806 and 807 and Createcolumn at 808 and 809, and
                ' Tableconstraint has two named forms and a bare one at 810 to 812.
                ' Tableconstraintdefinition is numbered 1 to 4 at 816 to 819, with suffix k at 815
                ' + k.
                Case 806
                    NewObject = CreateRule_Createcolumnlist_Comma(.Tokens, config)

                Case 807
                    NewObject = CreateRule_Createcolumnlist(.Tokens, config)

                Case 808
                    NewObject = CreateRule_Createcolumn(.Tokens, config)

                Case 809
                    NewObject = CreateRule_Createcolumn2(.Tokens, config)

                Case 810
                    NewObject = CreateRule_Tableconstraint_Constraint(.Tokens, config)

                Case 811
                    NewObject = CreateRule_Tableconstraint_Index(.Tokens, config)

                Case 812
                    NewObject = CreateRule_Tableconstraint(.Tokens, config)

                Case 813
                    NewObject = CreateRule_Optionalconstraintname(.Tokens, config)

                Case 814
                    NewObject = CreateRule_Optionalconstraintname2(.Tokens, config)

                Case 815
                    NewObject = CreateRule_Constraintname_Identifier(.Tokens, config)

                Case 816
                    NewObject = CreateRule_Tableconstraintdefinition(.Tokens, config)

                Case 817
                    NewObject = CreateRule_Tableconstraintdefinition2(.Tokens, config)

                Case 818
                    NewObject = CreateRule_Tableconstraintdefinition3(.Tokens, config)

                Case 819
                    NewObject = CreateRule_Tableconstraintdefinition4(.Tokens, config)

                Case 820
                    NewObject = CreateRule_Columndefinition(.Tokens, config)

                Case 821
                    NewObject = CreateRule_Createcolumndefinition(.Tokens, config)

                Case 822
                    NewObject = CreateRule_Createcolumndefinition_As(.Tokens, config)

                Case 823
                    NewObject = CreateRule_Optionaltype(.Tokens, config)

                Case 824
                    NewObject = CreateRule_Optionaltype2(.Tokens, config)

                Case 825
                    NewObject = CreateRule_Optionalconstraintlist(.Tokens, config)

                Case 826
                    NewObject = CreateRule_Optionalconstraintlist2(.Tokens, config)

                Case 827
                    NewObject = CreateRule_Constraintlist(.Tokens, config)

                Case 828
                    NewObject = CreateRule_Constraintlist2(.Tokens, config)

                Case 829
                    NewObject = CreateRule_Checkconstraint_Check_Lparen_Rparen(.Tokens, config)

                ' Columnconstraint is a plain numbered run from 830 to 835, with suffix k at 829 +
                ' k. Nullnotnull, Identityconstraint and Integervalue take 836 to 843.
                ' Integervalue gives three names for Integerliteral, one each with a _Minus
                ' prefix, a _Plus prefix and none.
                Case 830
                    NewObject = CreateRule_Columnconstraint(.Tokens, config)

                Case 831
                    NewObject = CreateRule_Columnconstraint2(.Tokens, config)

                Case 832
                    NewObject = CreateRule_Columnconstraint3(.Tokens, config)

                Case 833
                    NewObject = CreateRule_Columnconstraint4(.Tokens, config)

                Case 834
                    NewObject = CreateRule_Columnconstraint5(.Tokens, config)

                Case 835
                    NewObject = CreateRule_Columnconstraint6(.Tokens, config)

                Case 836
                    NewObject = CreateRule_Nullnotnull_Null(.Tokens, config)

                Case 837
                    NewObject = CreateRule_Nullnotnull_Not_Null(.Tokens, config)

                Case 838
                    NewObject = CreateRule_Identityconstraint_Identity(.Tokens, config)

                Case 839
                    NewObject = CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(.Tokens, config)

                Case 840
                    NewObject = CreateRule_Identityconstraint_Auto_increment(.Tokens, config)

                Case 841
                    NewObject = CreateRule_Integervalue_Minus_Integerliteral(.Tokens, config)

                Case 842
                    NewObject = CreateRule_Integervalue_Plus_Integerliteral(.Tokens, config)

                Case 843
                    NewObject = CreateRule_Integervalue_Integerliteral(.Tokens, config)

                Case 844
                    NewObject = CreateRule_Defaultconstraint_Default(.Tokens, config)

                Case 845
                    NewObject = CreateRule_Uniqueconstraint(.Tokens, config)

                ' Uniquetype at 846 to 848 and Clusteredtype at 849 to 851 are both three-entry
                ' groups. Clusteredtype's third entry is bare, while all three Uniquetype entries
                ' are named. Example: index 851 calls CreateRule_Clusteredtype.
                Case 846
                    NewObject = CreateRule_Uniquetype_Primary_Key(.Tokens, config)

                Case 847
                    NewObject = CreateRule_Uniquetype_Unique(.Tokens, config)

                Case 848
                    NewObject = CreateRule_Uniquetype_Nonunique(.Tokens, config)

                Case 849
                    NewObject = CreateRule_Clusteredtype_Clustered(.Tokens, config)

                Case 850
                    NewObject = CreateRule_Clusteredtype_Nonclustered(.Tokens, config)

                Case 851
                    NewObject = CreateRule_Clusteredtype(.Tokens, config)

                Case 852
                    NewObject = CreateRule_Constraintcolumns_Lparen_Rparen(.Tokens, config)

                Case 853
                    NewObject = CreateRule_Constraintcolumns(.Tokens, config)

                Case 854
                    NewObject = CreateRule_Foreignconstraint_References(.Tokens, config)

                Case 855
                    NewObject = CreateRule_Referencedcolumns(.Tokens, config)

                Case 856
                    NewObject = CreateRule_Defaultcolumnconstraint_For(.Tokens, config)

                Case 857
                    NewObject = CreateRule_Optionalforeignkey_Foreign_Key_Lparen_Rparen(.Tokens, config)

                Case 858
                    NewObject = CreateRule_Optionalforeignkey(.Tokens, config)

                Case 859
                    NewObject = CreateRule_Optionalcolumnnamelist_Lparen_Rparen(.Tokens, config)

                Case 860
                    NewObject = CreateRule_Optionalcolumnnamelist(.Tokens, config)

                Case 861
                    NewObject = CreateRule_Constraintcolumnlist_Comma(.Tokens, config)

                Case 862
                    NewObject = CreateRule_Constraintcolumnlist(.Tokens, config)

                Case 863
                    NewObject = CreateRule_Constraintcolumn(.Tokens, config)

                Case 864
                    NewObject = CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(.Tokens, config)

                Case 865
                    NewObject = CreateRule_Checkornocheck_Check(.Tokens, config)

                Case 866
                    NewObject = CreateRule_Checkornocheck_Nocheck(.Tokens, config)

                Case 867
                    NewObject = CreateRule_Withcheckornocheck_With_Check(.Tokens, config)

                Case 868
                    NewObject = CreateRule_Withcheckornocheck_With_Nocheck(.Tokens, config)

                Case 869
                    NewObject = CreateRule_Withcheckornocheck(.Tokens, config)

                Case 870
                    NewObject = CreateRule_Ondelete_On_Delete(.Tokens, config)

                Case 871
                    NewObject = CreateRule_Ondelete(.Tokens, config)

                Case 872
                    NewObject = CreateRule_Ondeleteoption_Cascade(.Tokens, config)

                Case 873
                    NewObject = CreateRule_Ondeleteoption_Set_Null(.Tokens, config)

                Case 874
                    NewObject = CreateRule_Ondeleteoption_Set_Default(.Tokens, config)

                Case 875
                    NewObject = CreateRule_Ondeleteoption_Noaction(.Tokens, config)

                ' Altertablestm is a single entry at 876, followed by six Tablealteration handlers
                ' at 877 to 882 and Ifnotexistsorreplace at 883 to 885. Worked lookup: index 880
                ' calls CreateRule_Tablealteration_Drop_Constraint, between the Drop_Column
                ' handler at 879 and the Drop_Index handler at 881.
                Case 876
                    NewObject = CreateRule_Altertablestm_Alter_Table(.Tokens, config)

                Case 877
                    NewObject = CreateRule_Tablealteration_Add(.Tokens, config)

                Case 878
                    NewObject = CreateRule_Tablealteration_Alter_Column(.Tokens, config)

                Case 879
                    NewObject = CreateRule_Tablealteration_Drop_Column(.Tokens, config)

                Case 880
                    NewObject = CreateRule_Tablealteration_Drop_Constraint(.Tokens, config)

                Case 881
                    NewObject = CreateRule_Tablealteration_Drop_Index(.Tokens, config)

                Case 882
                    NewObject = CreateRule_Tablealteration_Lparen_Rparen(.Tokens, config)

                Case 883
                    NewObject = CreateRule_Ifnotexistsorreplace_If_Not_Exists(.Tokens, config)

                Case 884
                    NewObject = CreateRule_Ifnotexistsorreplace_Or_Replace(.Tokens, config)

                Case 885
                    NewObject = CreateRule_Ifnotexistsorreplace(.Tokens, config)

                Case 886
                    NewObject = CreateRule_Username_Identifier(.Tokens, config)

                ' Schema-prefixed handlers occupy 887 to 890, including two Createschemastm forms
                ' at 887 and 888. Entries 891 and 892 have names that differ by Executedynamicstm
                ' versus Executedynamicsqlstm. Each keeps its own Case even though the names
                ' nearly match.
                Case 887
                    NewObject = CreateRule_Createschemastm_Create_Schema(.Tokens, config)

                Case 888
                    NewObject = CreateRule_Createschemastm_Create_Schema_Authorization(.Tokens, config)

                Case 889
                    NewObject = CreateRule_Schemaname_Identifier(.Tokens, config)

                Case 890
                    NewObject = CreateRule_Dropschemastm_Drop_Schema(.Tokens, config)

                Case 891
                    NewObject = CreateRule_Executedynamicstm_Execute_Lparen_Rparen(.Tokens, config)

                Case 892
                    NewObject = CreateRule_Executedynamicsqlstm_Execute_Dynamic(.Tokens, config)

                Case 893
                    NewObject = CreateRule_Printstm_Print(.Tokens, config)

                ' Entries 894 to 902 include Assertelse at 895 and 896, That at 898 and 899, and
                ' the two named Ororelse forms at 900 and 901. A rule index of 899 reaches the
                ' bare CreateRule_That, while 898 reaches CreateRule_That_That.
                Case 894
                    NewObject = CreateRule_Assertstm_Assert(.Tokens, config)

                Case 895
                    NewObject = CreateRule_Assertelse(.Tokens, config)

                Case 896
                    NewObject = CreateRule_Assertelse2(.Tokens, config)

                Case 897
                    NewObject = CreateRule_Assertexists_Exists(.Tokens, config)

                Case 898
                    NewObject = CreateRule_That_That(.Tokens, config)

                Case 899
                    NewObject = CreateRule_That(.Tokens, config)

                Case 900
                    NewObject = CreateRule_Ororelse_Or(.Tokens, config)

                Case 901
                    NewObject = CreateRule_Ororelse_Else(.Tokens, config)

                Case 902
                    NewObject = CreateRule_Assertsnowflakestm_Assert_Snowflake(.Tokens, config)

                ' Index handlers run 903 to 915. Optionalindexname at 903 and 904 is a bare-and-2
                ' pair. Unique, Orreplace, Includeindexcolumns and Partialindex each follow a
                ' named form with a bare one. Example: 913 calls the bare
                ' CreateRule_Includeindexcolumns.
                Case 903
                    NewObject = CreateRule_Optionalindexname(.Tokens, config)

                Case 904
                    NewObject = CreateRule_Optionalindexname2(.Tokens, config)

                Case 905
                    NewObject = CreateRule_Indexname_Identifier(.Tokens, config)

                Case 906
                    NewObject = CreateRule_Dropindexstm_Drop_Index_On(.Tokens, config)

                Case 907
                    NewObject = CreateRule_Createindexstm_Create_Index_On_Lparen_Rparen(.Tokens, config)

                Case 908
                    NewObject = CreateRule_Unique_Unique(.Tokens, config)

                Case 909
                    NewObject = CreateRule_Unique(.Tokens, config)

                Case 910
                    NewObject = CreateRule_Orreplace_Or_Replace(.Tokens, config)

                Case 911
                    NewObject = CreateRule_Orreplace(.Tokens, config)

                Case 912
                    NewObject = CreateRule_Includeindexcolumns_Include_Lparen_Rparen(.Tokens, config)

                Case 913
                    NewObject = CreateRule_Includeindexcolumns(.Tokens, config)

                Case 914
                    NewObject = CreateRule_Partialindex_Where(.Tokens, config)

                Case 915
                    NewObject = CreateRule_Partialindex(.Tokens, config)

                Case 916
                    NewObject = CreateRule_Dbname_Identifier(.Tokens, config)

                ' Database statements run 917 to 929. Databaseparametervalue at 923 to 925 ends
                ' with its bare form, and the two Termination handlers at 928 and 929 have no bare
                ' form. Example: 926 calls CreateRule_Alterdatabasetermination_With, and 927 the
                ' bare one.
                Case 917
                    NewObject = CreateRule_Createdatabasestm_Create_Database(.Tokens, config)

                Case 918
                    NewObject = CreateRule_Dropdatabasestm_Drop_Database(.Tokens, config)

                Case 919
                    NewObject = CreateRule_Alterdatabasestm_Alter_Database(.Tokens, config)

                Case 920
                    NewObject = CreateRule_Databasealteration(.Tokens, config)

                Case 921
                    NewObject = CreateRule_Databasealteration_Set_Semi(.Tokens, config)

                Case 922
                    NewObject = CreateRule_Databaseparameter_Identifier(.Tokens, config)

                Case 923
                    NewObject = CreateRule_Databaseparametervalue_On(.Tokens, config)

                Case 924
                    NewObject = CreateRule_Databaseparametervalue_Off(.Tokens, config)

                Case 925
                    NewObject = CreateRule_Databaseparametervalue(.Tokens, config)

                Case 926
                    NewObject = CreateRule_Alterdatabasetermination_With(.Tokens, config)

                Case 927
                    NewObject = CreateRule_Alterdatabasetermination(.Tokens, config)

                Case 928
                    NewObject = CreateRule_Termination_No_wait(.Tokens, config)

                Case 929
                    NewObject = CreateRule_Termination_Rollback_Immediate(.Tokens, config)

                ' Indices 930 to 933 are single entries. Indexlist, Optionalindexlist and
                ' Fullscanoption at 934 to 939 each put the named form ahead of the bare one.
                Case 930
                    NewObject = CreateRule_Usedatabasestm_Use(.Tokens, config)

                Case 931
                    NewObject = CreateRule_Killstm_Kill(.Tokens, config)

                Case 932
                    NewObject = CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(.Tokens, config)

                Case 933
                    NewObject = CreateRule_Updatestatisticsstm_Updatestatistics(.Tokens, config)

                Case 934
                    NewObject = CreateRule_Indexlist_Comma(.Tokens, config)

                Case 935
                    NewObject = CreateRule_Indexlist(.Tokens, config)

                Case 936
                    NewObject = CreateRule_Optionalindexlist_Lparen_Rparen(.Tokens, config)

                Case 937
                    NewObject = CreateRule_Optionalindexlist(.Tokens, config)

                Case 938
                    NewObject = CreateRule_Fullscanoption_Withfullscan(.Tokens, config)

                Case 939
                    NewObject = CreateRule_Fullscanoption(.Tokens, config)

                ' Login, role and user entries run 940 to 952. Userlogin has three named forms at
                ' 944 to 946, and Asuserrole a named and a bare form at 947 and 948. Worked
                ' lookup: 950 calls CreateRule_Dropuserstm_Drop_User, and 951 calls
                ' CreateRule_Droploginstm_Drop_Login.
                Case 940
                    NewObject = CreateRule_Login_Identifier(.Tokens, config)

                Case 941
                    NewObject = CreateRule_Role_Identifier(.Tokens, config)

                Case 942
                    NewObject = CreateRule_Createloginstm_Create_Login_With(.Tokens, config)

                Case 943
                    NewObject = CreateRule_Createuserstm_Create_User(.Tokens, config)

                Case 944
                    NewObject = CreateRule_Userlogin_Without_Login(.Tokens, config)

                Case 945
                    NewObject = CreateRule_Userlogin_For_Login(.Tokens, config)

                Case 946
                    NewObject = CreateRule_Userlogin_With(.Tokens, config)

                Case 947
                    NewObject = CreateRule_Asuserrole_As(.Tokens, config)

                Case 948
                    NewObject = CreateRule_Asuserrole(.Tokens, config)

                Case 949
                    NewObject = CreateRule_Alteruserstm_Alter_User_With(.Tokens, config)

                Case 950
                    NewObject = CreateRule_Dropuserstm_Drop_User(.Tokens, config)

                Case 951
                    NewObject = CreateRule_Droploginstm_Drop_Login(.Tokens, config)

                Case 952
                    NewObject = CreateRule_Alterrolestm_Alter_Role_Add_Member(.Tokens, config)

                ' Workflow entries fill 953 to 974. Waitmode at 959 to 961 and Errormode at 962 to
                ' 964 each give two named forms and then a bare one. Workflowtype at 956 to 958
                ' has three named forms and no bare one.
                Case 953
                    NewObject = CreateRule_Workflow_Lparen_Rparen(.Tokens, config)

                Case 954
                    NewObject = CreateRule_Workflowname(.Tokens, config)

                Case 955
                    NewObject = CreateRule_Workflowname2(.Tokens, config)

                Case 956
                    NewObject = CreateRule_Workflowtype_Workflow(.Tokens, config)

                Case 957
                    NewObject = CreateRule_Workflowtype_Parallel(.Tokens, config)

                Case 958
                    NewObject = CreateRule_Workflowtype_Async(.Tokens, config)

                Case 959
                    NewObject = CreateRule_Waitmode_Nowait_Global(.Tokens, config)

                Case 960
                    NewObject = CreateRule_Waitmode_Nowait(.Tokens, config)

                Case 961
                    NewObject = CreateRule_Waitmode(.Tokens, config)

                Case 962
                    NewObject = CreateRule_Errormode_On_Error_Continue(.Tokens, config)

                Case 963
                    NewObject = CreateRule_Errormode_On_Error_Stop(.Tokens, config)

                Case 964
                    NewObject = CreateRule_Errormode(.Tokens, config)

                Case 965
                    NewObject = CreateRule_Workflowitem(.Tokens, config)

                Case 966
                    NewObject = CreateRule_Workflowitem_Wait(.Tokens, config)

                ' Workflowelement spans 967 to 970: the bare name at 967, _Procedure at 968, and
                ' Workflowelement2 and 3 at 969 and 970. The digit counts from the bare name, so
                ' Workflowelement3 is the fourth entry.
                Case 967
                    NewObject = CreateRule_Workflowelement(.Tokens, config)

                Case 968
                    NewObject = CreateRule_Workflowelement_Procedure(.Tokens, config)

                Case 969
                    NewObject = CreateRule_Workflowelement2(.Tokens, config)

                Case 970
                    NewObject = CreateRule_Workflowelement3(.Tokens, config)

                Case 971
                    NewObject = CreateRule_Workflowexecparams_Lparen_Rparen(.Tokens, config)

                Case 972
                    NewObject = CreateRule_Workflowexecparams(.Tokens, config)

                Case 973
                    NewObject = CreateRule_Workflowitemlist_Comma(.Tokens, config)

                Case 974
                    NewObject = CreateRule_Workflowitemlist(.Tokens, config)

                ' Index 975 is the single Csv_Export entry. The option groups from 976 to 985 come
                ' in twos, and both Optionname forms at 980 and 981 are named. A reduction at 983
                ' reaches CreateRule_Parameteroption_Eq, the second of the Parameteroption pair.
                Case 975
                    NewObject = CreateRule_Csv_Export_Csv_As(.Tokens, config)

                Case 976
                    NewObject = CreateRule_Withoptionsoptional(.Tokens, config)

                Case 977
                    NewObject = CreateRule_Withoptionsoptional2(.Tokens, config)

                Case 978
                    NewObject = CreateRule_Withoptions_With(.Tokens, config)

                Case 979
                    NewObject = CreateRule_Withoptions_With_Lparen_Rparen(.Tokens, config)

                Case 980
                    NewObject = CreateRule_Optionname_Identifier(.Tokens, config)

                Case 981
                    NewObject = CreateRule_Optionname_Separator(.Tokens, config)

                Case 982
                    NewObject = CreateRule_Parameteroption(.Tokens, config)

                Case 983
                    NewObject = CreateRule_Parameteroption_Eq(.Tokens, config)

                Case 984
                    NewObject = CreateRule_Parameteroptionlist_Comma(.Tokens, config)

                Case 985
                    NewObject = CreateRule_Parameteroptionlist(.Tokens, config)

                ' Data-prefixed entries cover 986 to 997: Data and Data2 at 986 and 987, Dataset
                ' at 988, the Dataassigmentlist pair at 989 and 990, and five Dataitemtype
                ' handlers at 992 to 996. Example: 994 calls CreateRule_Dataitemtype_Array.
                Case 986
                    NewObject = CreateRule_Data(.Tokens, config)

                Case 987
                    NewObject = CreateRule_Data2(.Tokens, config)

                Case 988
                    NewObject = CreateRule_Dataset_Dataset_Lparen_Rparen(.Tokens, config)

                Case 989
                    NewObject = CreateRule_Dataassigmentlist_Comma(.Tokens, config)

                Case 990
                    NewObject = CreateRule_Dataassigmentlist(.Tokens, config)

                Case 991
                    NewObject = CreateRule_Dataassigment_Eq(.Tokens, config)

                Case 992
                    NewObject = CreateRule_Dataitemtype_Object(.Tokens, config)

                Case 993
                    NewObject = CreateRule_Dataitemtype_Value(.Tokens, config)

                Case 994
                    NewObject = CreateRule_Dataitemtype_Array(.Tokens, config)

                Case 995
                    NewObject = CreateRule_Dataitemtype_List(.Tokens, config)

                Case 996
                    NewObject = CreateRule_Dataitemtype_Get(.Tokens, config)

                Case 997
                    NewObject = CreateRule_Dataitem_Lparen_Rparen(.Tokens, config)

                ' Export and Excel entries run 998 to 1002, with Exceldataset's _Comma form at
                ' 1000 before its bare form at 1001. Run and Cmd at 1003 and 1004 are single
                ' entries.
                Case 998
                    NewObject = CreateRule_Export_Export(.Tokens, config)

                Case 999
                    NewObject = CreateRule_Exportexcel_Excel(.Tokens, config)

                Case 1000
                    NewObject = CreateRule_Exceldataset_Comma(.Tokens, config)

                Case 1001
                    NewObject = CreateRule_Exceldataset(.Tokens, config)

                Case 1002
                    NewObject = CreateRule_Datasettable_Lparen_Rparen(.Tokens, config)

                Case 1003
                    NewObject = CreateRule_Run_Run(.Tokens, config)

                Case 1004
                    NewObject = CreateRule_Cmd_Cmd(.Tokens, config)

                ' Cmdliteral spans 1005 to 1011 and opens like the Literal run at 17 to 20:
                ' Integerliteral, Hexliteral, Realliteral, then the bare name at 1008. Unlike
                ' Literal, it ends with an _Identifier form at 1011. Matching names do not mean
                ' matching handlers: 17 and 1005 call different methods.
                Case 1005
                    NewObject = CreateRule_Cmdliteral_Integerliteral(.Tokens, config)

                Case 1006
                    NewObject = CreateRule_Cmdliteral_Hexliteral(.Tokens, config)

                Case 1007
                    NewObject = CreateRule_Cmdliteral_Realliteral(.Tokens, config)

                Case 1008
                    NewObject = CreateRule_Cmdliteral(.Tokens, config)

                Case 1009
                    NewObject = CreateRule_Cmdliteral_Booleanliteral(.Tokens, config)

                Case 1010
                    NewObject = CreateRule_Cmdliteral_Null(.Tokens, config)

                Case 1011
                    NewObject = CreateRule_Cmdliteral_Identifier(.Tokens, config)

                Case 1012
                    NewObject = CreateRule_Cmdliterallist(.Tokens, config)

                ' 1013 is the highest index this Select handles. A reduction with any larger
                ' index, or a negative one, passes every Case and reaches End Select with
                ' NewObject still Nothing, so the method returns Nothing without calling a
                ' handler.
                Case 1013
                    NewObject = CreateRule_Cmdliterallist2(.Tokens, config)

            End Select

        End With

        ' The handler's result comes back as the same reference, unwrapped. Callers that cast it
        ' rely on the chosen handler's own return type, which this method does not check.
        Return NewObject

    End Function


End Class
