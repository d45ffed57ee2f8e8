' Gives a name to each grammar rule index that the TemplateParser builder code compares against.
' It is a private enum nested in the partial class, so only the class's other partial parts can
' use it. Each member's Integer value is that rule's position in the grammar's rule list, counted
' from 0. A rule index taken from a parse can therefore be converted to this type and tested by
' name in a Select Case. Nothing here holds state or runs code; the enum is only the shared
' vocabulary between the grammar and the builders.
Imports Sydadex.Sql.GoldParser

Partial Friend MustInherit Class TemplateParser
	Inherits GoldParser.Parser

	''' <summary>
	''' The values run from 0 to 979, one per rule, with no gaps and no repeats. Because the
	''' underlying type is Integer, an index converts with CType and is never range-checked. An
	''' index above 979 still converts, but it matches no named member, so a Select Case over these
	''' members sends it to Case Else rather than failing.
	''' </summary>
	Private Enum RuleConstants As Integer
		''' <summary>
		''' Index 0. Members are named Rule_, then the rule's head, then the terminals of that
		''' alternative in order. For example,
		''' Rule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen (95) is the Type alternative
		''' whose terminals are a parenthesis, an integer, a comma, an integer and a closing
		''' parenthesis.
		''' </summary>
		Rule_Inicio = 0
		''' <summary>
		''' Indexes 1 to 3 are three alternatives of one head. Their terminal lists differ, so each
		''' name is already unique and none needs a digit suffix.
		''' </summary>
		Rule_Inicio_Crono_deserialize = 1
		Rule_Inicio_Crono_deserialize_into = 2
		Rule_Inicio_Crono_clean_code = 3
		Rule_Programa = 4
		Rule_Programa2 = 5
		Rule_Sqlstms = 6
		Rule_Sqlstms2 = 7
		Rule_Deserializable = 8
		Rule_Deserializable2 = 9
		''' <summary>
		''' This name has no terminal part because the alternative has no terminals of its own. A
		''' second alternative of that kind needs a digit to stay unique, so Rule_Literal2 is 25
		''' rather than 19, with seven other Literal alternatives numbered between them.
		''' </summary>
		Rule_Stringvalue_Stringliteral = 10
		Rule_Stringvalue_Textliteral = 11
		Rule_Textliteralvalue_Textliteral = 12
		Rule_Stringlist_Comma = 13
		Rule_Stringlist = 14
		Rule_Literal_Integerliteral = 15
		Rule_Literal_Hexliteral = 16
		Rule_Literal_Realliteral = 17
		''' <summary>
		''' The sign is not stored as a separate token value. It is known only from which of these
		''' two indexes (26 for an integer, 27 for a real) the parse reports.
		''' </summary>
		Rule_Literal = 18
		Rule_Literal_Dateliteral = 19
		Rule_Literal_Booleanliteral = 20
		Rule_Literal_File_content = 21
		Rule_Literal_Null = 22
		Rule_Literal_Select_all = 23
		Rule_Literal_Undefined = 24
		Rule_Literal2 = 25
		Rule_Negativeliteral_Minus_Integerliteral = 26
		Rule_Negativeliteral_Minus_Realliteral = 27
		Rule_Expressionliteral = 28
		''' <summary>
		''' When two alternatives of one head list the same terminals, the later one gets the suffix
		''' 2, then 3 and so on. Indexes 37 and 38 both read as Value with parentheses, so only the
		''' number, not the name, says which right side matched.
		''' </summary>
		Rule_Expressionliteral2 = 29
		Rule_Expressionliteral_Plus = 30
		Rule_Expressionliteral3 = 31
		Rule_Expressionliteraldefinition_Expression_Lparen_Rparen = 32
		''' <summary>
		''' Indexes 39 to 42 are four Value alternatives with no terminals, told apart only by the
		''' suffixes (none, 2, 3, 4) in grammar order.
		''' </summary>
		Rule_Expressiondefinition = 33
		Rule_Expressiondefinition2 = 34
		Rule_Expressionlistvalue_Expression_list_Lparen_Rparen = 35
		Rule_Expressionlistvalue_Lbrace_Rbrace = 36
		Rule_Value_Lparen_Rparen = 37
		Rule_Value_Lparen_Rparen2 = 38
		''' <summary>
		''' Object literal alternatives are 47 to 54 and continue at 976 and 977 at the end of the
		''' enum. Code that must handle every object literal has to test ten values, not eight.
		''' </summary>
		Rule_Value = 39
		Rule_Value2 = 40
		Rule_Value3 = 41
		Rule_Value4 = 42
		Rule_Specialvalue = 43
		Rule_Specialvalue2 = 44
		Rule_Specialvalue3 = 45
		Rule_Specialvalue4 = 46
		Rule_Objectliteral = 47
		Rule_Objectliteral_Object_type = 48
		Rule_Objectliteral_Directory = 49
		Rule_Objectliteral_Parameter_list_Lparen_Rparen = 50
		Rule_Objectliteral_Where_Lparen_Rparen = 51
		''' <summary>
		''' Objecttype has one alternative carrying an Identifier (60) and one with no terminal
		''' (61). Indexes 62 to 64 belong to the separate Reservedtypes head.
		''' </summary>
		Rule_Objectliteral2 = 52
		Rule_Objectliteral3 = 53
		Rule_Objectliteral4 = 54
		Rule_Genericliteral = 55
		Rule_Genericliteral2 = 56
		Rule_Listvalue_Lparen_Rparen = 57
		Rule_Emptyablelist = 58
		Rule_Emptyablelist2 = 59
		Rule_Objecttype_Identifier = 60
		Rule_Objecttype = 61
		Rule_Reservedtypes_Snowflake = 62
		Rule_Reservedtypes_Database = 63
		Rule_Reservedtypes_Table = 64
		Rule_List = 65
		Rule_List2 = 66
		Rule_List3 = 67
		Rule_Literallist_Comma = 68
		Rule_Literallist = 69
		Rule_Propertyname_Identifier = 70
		Rule_Propertyname = 71
		Rule_Reservedword_To = 72
		Rule_Propertyassigment_Eq = 73
		Rule_Assigment = 74
		Rule_Assigment2 = 75
		Rule_Assigmentlist_Comma = 76
		Rule_Assigmentlist = 77
		Rule_Object_Lparen_Rparen = 78
		Rule_Object = 79
		Rule_Optionalassigmentlist = 80
		Rule_Optionalassigmentlist2 = 81
		Rule_Dictionary_Dictionary_Lparen_Rparen = 82
		Rule_Variableassignmentlist_Comma = 83
		Rule_Variableassignmentlist = 84
		Rule_Variableassignment_Eq = 85
		Rule_Expressionorrows = 86
		Rule_Expressionorrows2 = 87
		Rule_Filelocation_Uri = 88
		Rule_Filelocation_File = 89
		Rule_Filelocationorstring = 90
		''' <summary>
		''' A head named Optional-something comes as a pair: the alternative carrying the keyword
		''' token (98) and the one without it (99). The bare member is the case where the keyword is
		''' absent.
		''' </summary>
		Rule_Filelocationorstring2 = 91
		Rule_Typename_Identifier = 92
		Rule_Type = 93
		Rule_Type_Lparen_Integerliteral_Rparen = 94
		Rule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen = 95
		Rule_Type_Lparenmaxrparen = 96
		Rule_Type2 = 97
		Rule_Optionalarray_Array = 98
		Rule_Optionalarray = 99
		Rule_Taggedsqlstm = 100
		Rule_Sqlstm = 101
		Rule_Sqlstm2 = 102
		Rule_Sqlstm3 = 103
		Rule_Sqlstm4 = 104
		Rule_Sqlstm5 = 105
		Rule_Sqlstm6 = 106
		Rule_Sqlstm7 = 107
		Rule_Sqlstm_Semi = 108
		Rule_Declareobject_Exclam = 109
		Rule_Query = 110
		Rule_Query2 = 111
		''' <summary>
		''' Dml has nineteen terminal-free alternatives, from 112 to 130. The suffix n equals value
		''' minus 112 plus 1, so Dml5 is 116 and Dml19 is 130.
		''' </summary>
		Rule_Dml = 112
		Rule_Dml2 = 113
		Rule_Dml3 = 114
		Rule_Dml4 = 115
		Rule_Dml5 = 116
		Rule_Dml6 = 117
		Rule_Dml7 = 118
		Rule_Dml8 = 119
		Rule_Dml9 = 120
		Rule_Dml10 = 121
		Rule_Dml11 = 122
		Rule_Dml12 = 123
		Rule_Dml13 = 124
		Rule_Dml14 = 125
		Rule_Dml15 = 126
		Rule_Dml16 = 127
		Rule_Dml17 = 128
		Rule_Dml18 = 129
		Rule_Dml19 = 130
		Rule_Development = 131
		Rule_Development2 = 132
		Rule_Development3 = 133
		Rule_Development4 = 134
		Rule_Development5 = 135
		Rule_Development6 = 136
		Rule_Development7 = 137
		Rule_Development8 = 138
		Rule_Development9 = 139
		Rule_Development10 = 140
		Rule_Declarationstm = 141
		Rule_Declarationstm2 = 142
		Rule_Ddl = 143
		Rule_Ddl2 = 144
		Rule_Ddl3 = 145
		Rule_Ddl4 = 146
		Rule_Ddl5 = 147
		Rule_Ddl6 = 148
		Rule_Ddl7 = 149
		Rule_Ddl8 = 150
		''' <summary>
		''' Createstm alternatives run 155 to 163 with the same numbering rule. Createstm5 traces as
		''' 155 + 5 - 1 = 159.
		''' </summary>
		Rule_Ddl9 = 151
		Rule_Ddl10 = 152
		Rule_Ddl11 = 153
		Rule_Ddl12 = 154
		Rule_Createstm = 155
		Rule_Createstm2 = 156
		Rule_Createstm3 = 157
		Rule_Createstm4 = 158
		Rule_Createstm5 = 159
		Rule_Createstm6 = 160
		Rule_Createstm7 = 161
		Rule_Createstm8 = 162
		Rule_Createstm9 = 163
		Rule_Dmlorddl = 164
		Rule_Dmlorddl2 = 165
		Rule_Dmlorddl3 = 166
		Rule_Freesqlstm_Sql = 167
		Rule_Beginstm_Begin_End = 168
		Rule_Begintrystm_Begin_Try_End = 169
		Rule_Optionalcatch_Begincatch_End = 170
		Rule_Optionalcatch = 171
		Rule_Try_Try = 172
		Rule_Try = 173
		Rule_Catch_Catch = 174
		Rule_Catch = 175
		Rule_Starttransactionstm_Start_Transaction = 176
		Rule_Starttransactionstm_Begin_Transaction = 177
		Rule_Commitstm_Commit = 178
		Rule_Rollbackstm_Rollback = 179
		Rule_Transaction_Transaction = 180
		Rule_Transaction = 181
		''' <summary>
		''' Selectstm spans 190 to 194. Indexes 190 and 193 carry the same single Select terminal,
		''' so the 2 suffix is what separates them. Index 192 has no terminal at all.
		''' </summary>
		Rule_Throwstm_Throw = 182
		Rule_Raisestm_Raiserror_Lparen_Rparen = 183
		Rule_Throwargument = 184
		Rule_Throwargument2 = 185
		Rule_Unionstm = 186
		Rule_Unionstm2 = 187
		Rule_Union_Union_All = 188
		Rule_Union_Union = 189
		Rule_Selectstm_Select = 190
		Rule_Selectstm_Select_Semi = 191
		Rule_Selectstm = 192
		Rule_Selectstm_Select2 = 193
		Rule_Selectstm_Select_Where = 194
		Rule_Fromclause_From_Database = 195
		Rule_Fromclause_From_Schema = 196
		Rule_Fromclause_From = 197
		Rule_Fromclause_From2 = 198
		Rule_Optionaldatabasename = 199
		Rule_Optionaldatabasename2 = 200
		Rule_Optionaldatabasename3 = 201
		Rule_Customselect = 202
		Rule_Customselect2 = 203
		Rule_Customselect3 = 204
		''' <summary>
		''' Columns alternatives sit at 213, 214 and 978. The last one (SELECT * followed by more
		''' columns) is far from the other two, so a handler for the Columns head cannot assume a
		''' contiguous range.
		''' </summary>
		Rule_Customselect4 = 205
		Rule_Customselect5 = 206
		Rule_Customselect6 = 207
		Rule_Customselect7 = 208
		Rule_Selectcustomization_Lparen_Rparen = 209
		''' <summary>
		''' Here the list alternative with a Comma comes first (217) and the single-item alternative
		''' follows (218). The same order is used by most list heads in this enum, but not by all.
		''' </summary>
		Rule_Cutomizationname_Cronodollarfilesqlcontent = 210
		Rule_Cutomizationname_Cronodollarassertions = 211
		Rule_Cutomizationname_Cronodollarfilesystem = 212
		Rule_Columns_Times = 213
		Rule_Columns = 214
		Rule_Tag_Ltlt_Gtgt = 215
		Rule_Tag = 216
		Rule_Columnnamelist_Comma = 217
		Rule_Columnnamelist = 218
		Rule_Columnname_Identifier = 219
		Rule_Columnlist_Comma = 220
		Rule_Columnlist = 221
		Rule_Columnalias = 222
		Rule_Columnalias2 = 223
		Rule_Column = 224
		Rule_Column_Calculate = 225
		Rule_Column_Computed = 226
		Rule_Column_Idendifier = 227
		Rule_Column_Eq = 228
		Rule_Column2 = 229
		Rule_Simplecolumn = 230
		Rule_Simplecolumnproperties = 231
		Rule_Simplecolumnlist_Comma = 232
		Rule_Simplecolumnlist = 233
		Rule_Columnproperties = 234
		Rule_Bundle_Bundle = 235
		Rule_Bundle = 236
		Rule_Bundletype_None = 237
		Rule_Bundletype_Remove = 238
		Rule_Bundletype_Function_Identifier = 239
		Rule_Bundletype_Calculate = 240
		Rule_Bundletype = 241
		Rule_Nomerge_Nominusmerge = 242
		Rule_Nomerge = 243
		Rule_Defaultcombinevalue_Defaultminusvalue = 244
		Rule_Defaultcombinevalue = 245
		Rule_Columnassigmentlist_Comma = 246
		Rule_Columnassigmentlist = 247
		Rule_Columnassigment_Eq = 248
		Rule_Restriction_All = 249
		Rule_Restriction_Distinct = 250
		''' <summary>
		''' Indexes 259 to 261 each name an Integerliteral terminal. The count they carry is a token
		''' in the matched right side, not part of the index.
		''' </summary>
		Rule_Restriction = 251
		Rule_Top = 252
		Rule_Top2 = 253
		Rule_Topargument = 254
		Rule_Topargument2 = 255
		Rule_Topargument3 = 256
		Rule_Topargument4 = 257
		Rule_Topargument5 = 258
		Rule_Rown_Row_Integerliteral = 259
		Rule_Skipn_Skip_Integerliteral = 260
		Rule_Topn_Top_Integerliteral = 261
		Rule_Duplicates_Duplicates = 262
		Rule_Only_Only = 263
		Rule_Only = 264
		Rule_Percent_Percent = 265
		Rule_Percent = 266
		Rule_Topover = 267
		Rule_Comparestm_Compare = 268
		Rule_Combinestm_Combine = 269
		Rule_Combineby_By = 270
		Rule_Combineby = 271
		Rule_Calculatecombine_Calculate = 272
		Rule_Calculatecombine = 273
		Rule_Combineoptions_With = 274
		Rule_Combineoptions = 275
		Rule_Combineoptionjointype_Left_Join = 276
		Rule_Combineoptionjointype_Full_Join = 277
		Rule_Combineoptionjointype_Inner_Join = 278
		Rule_Combineoptionjointype_Union_All = 279
		Rule_Rows_Rows_Lparen_Rparen = 280
		Rule_Rows_Column = 281
		Rule_Rows_Row = 282
		Rule_Celllist_Comma = 283
		Rule_Celllist = 284
		Rule_Row_Lparen_Rparen = 285
		Rule_Rowlist = 286
		Rule_Rowlist2 = 287
		Rule_Optionalcomma_Comma = 288
		Rule_Optionalcomma = 289
		Rule_Cell = 290
		Rule_Cell_Eq = 291
		Rule_Cell2 = 292
		Rule_Selectintegers_Integers_Between_And = 293
		Rule_Selectfile_File = 294
		Rule_Withcolumnnames_With_Column_Names = 295
		Rule_Withcolumnnames = 296
		Rule_Separator_Separator = 297
		Rule_Separator = 298
		Rule_Filecolumns_Columns_Lparen_Rparen = 299
		Rule_Filecolumns = 300
		Rule_Filecolumnlist_Comma = 301
		Rule_Filecolumnlist = 302
		Rule_Filecolumn = 303
		Rule_Filecolumn2 = 304
		Rule_Selectinformation_Information_In = 305
		Rule_Informationtype_Tables = 306
		Rule_Informationtype_Columns = 307
		Rule_Informationtype_Routines = 308
		Rule_Informationtype_Statements = 309
		Rule_File = 310
		Rule_Fileid_File = 311
		Rule_Selectdifferences_Differences_Lparen_Rparen = 312
		Rule_Differencesoptions_With_All = 313
		Rule_Differencesoptions = 314
		Rule_Withstm_With = 315
		Rule_Withstm = 316
		Rule_Withlist = 317
		Rule_Withlist2 = 318
		Rule_Withitem_Lparen_Rparen = 319
		Rule_Withitem_Lparen_Rparen2 = 320
		Rule_Selecttable = 321
		Rule_Tabletype_Table = 322
		Rule_Tabletype_View = 323
		Rule_Tablenamefields_Lparen_Rparen = 324
		Rule_Tablenamefields = 325
		Rule_Databasename_Identifier = 326
		Rule_Tablename_Identifier = 327
		Rule_Materialize_Materialize = 328
		Rule_Materialize = 329
		Rule_Materializeinto_Into = 330
		Rule_Materializeinto = 331
		Rule_Tablealias = 332
		Rule_Tablealias2 = 333
		Rule_Tablealiasname_Identifier = 334
		Rule_Optionaltablealiasname = 335
		Rule_Optionaltablealiasname2 = 336
		Rule_Tablenamelist_Comma = 337
		Rule_Tablenamelist = 338
		Rule_Fromtablelist_Comma = 339
		Rule_Fromtablelist = 340
		Rule_Tablenameasalias = 341
		Rule_Emptyableexpressionlist = 342
		Rule_Emptyableexpressionlist2 = 343
		Rule_Expressionlistoptional_Lparen_Rparen = 344
		Rule_Expressionlistoptional = 345
		Rule_Fromtable = 346
		Rule_Resultset = 347
		Rule_Resultset_Lparen_Rparen = 348
		Rule_Resultset2 = 349
		Rule_Resultset_Openrowset_Lparen_Rparen = 350
		Rule_Resultset_Union_Lparen_Rparen = 351
		Rule_Subquery = 352
		Rule_Subquery2 = 353
		Rule_Subquery3 = 354
		Rule_Tablefilter_Filter_Lparen_Rparen = 355
		Rule_Tablefilter = 356
		Rule_Tablecolumns_Columns_Lparen_Rparen = 357
		Rule_Tablecolumns = 358
		Rule_Optionaladd_Add = 359
		Rule_Optionaladd = 360
		Rule_Joinlist = 361
		Rule_Joinlist2 = 362
		Rule_Optionaljoinlist = 363
		Rule_Optionaljoinlist2 = 364
		Rule_Join_Join = 365
		Rule_Join_Cross_Join = 366
		Rule_Join_Cross_Apply = 367
		Rule_Join_Outer_Apply = 368
		Rule_Join_Unpivot_Lparen_For_In_Lparen_Rparen_Rparen = 369
		Rule_On_On = 370
		Rule_On_Using = 371
		Rule_Usingdefinition = 372
		Rule_Usingdefinition_Lparen_Rparen = 373
		Rule_Optionaland_And = 374
		Rule_Optionaland = 375
		Rule_Columnandaliaslist_Comma = 376
		Rule_Columnandaliaslist = 377
		Rule_Columnandalias = 378
		Rule_Optionalcolumnname = 379
		Rule_Optionalcolumnname2 = 380
		Rule_Checksnowflake_Check_Snowflake = 381
		Rule_Checksnowflake = 382
		Rule_Checksnowflakelimit_Limit_Integerliteral = 383
		Rule_Checksnowflakelimit = 384
		Rule_Whenpredicate_When = 385
		Rule_Whenpredicate = 386
		Rule_Jointype_Inner = 387
		Rule_Jointype_Left = 388
		Rule_Jointype_Right = 389
		Rule_Jointype_Full = 390
		Rule_Jointype_Anti = 391
		Rule_Jointype_Semi = 392
		Rule_Remote_Remote = 393
		Rule_Remote = 394
		Rule_Outer_Outer = 395
		Rule_Outer = 396
		Rule_Joinsubtype_Multi = 397
		Rule_Joinsubtype_Lookup = 398
		Rule_Joinsubtype_Filter = 399
		Rule_Joinsubtype = 400
		Rule_Whereclause_Where = 401
		Rule_Whereclause = 402
		Rule_Groupclause_Group_By = 403
		Rule_Groupclause_Group_By_All = 404
		Rule_Groupclause = 405
		Rule_Orderclause_Order_By = 406
		Rule_Orderclause = 407
		Rule_Orderlist_Comma = 408
		Rule_Orderlist = 409
		Rule_Orderitem = 410
		Rule_Orderitem_All = 411
		Rule_Sorttype_Asc = 412
		Rule_Sorttype_Desc = 413
		Rule_Sorttype = 414
		''' <summary>
		''' The advanced predicate alternatives (423 to 448) mirror the plain Predicate ones (471 to
		''' 495). Up to Exists the gap is 48 (445 and 493), but Is_In at 446 has no plain
		''' counterpart, so from Is_Distinct_From on the gap is 47 (447 and 494).
		''' </summary>
		Rule_Havingclause_Having = 415
		Rule_Havingclause = 416
		Rule_Qualifyclause_Qualify = 417
		Rule_Qualifyclause = 418
		Rule_Expressionorpredicate_And = 419
		Rule_Expressionorpredicate_Or = 420
		Rule_Expressionorpredicate = 421
		Rule_Predicatelistadvanced = 422
		Rule_Predicateadvanced_Eq = 423
		Rule_Predicateadvanced_Lt = 424
		Rule_Predicateadvanced_Lteq = 425
		Rule_Predicateadvanced_Gt = 426
		Rule_Predicateadvanced_Gteq = 427
		Rule_Predicateadvanced_Ltgt = 428
		Rule_Predicateadvanced_Exclameq = 429
		Rule_Predicateadvanced_Ends_With = 430
		Rule_Predicateadvanced_Starts_With = 431
		Rule_Predicateadvanced_Contains = 432
		Rule_Predicateadvanced_Ends_With_Lparen_Rparen = 433
		Rule_Predicateadvanced_Starts_With_Lparen_Rparen = 434
		Rule_Predicateadvanced_Contains_Lparen_Rparen = 435
		Rule_Predicateadvanced_Like = 436
		Rule_Predicateadvanced_Between_And = 437
		''' <summary>
		''' This alternative exists only in the advanced predicate list; there is no
		''' Rule_Predicate_Is_In member.
		''' </summary>
		Rule_Predicateadvanced_Is_Null = 438
		Rule_Predicateadvanced_Is_Undefined = 439
		Rule_Predicateadvanced_Is_Select_all = 440
		''' <summary>
		''' The advanced optional limit (449 to 452) mirrors the plain one at 496 to 499, a gap of
		''' 47 that stays the same for all four members.
		''' </summary>
		Rule_Predicateadvanced_In_Lparen_Rparen = 441
		Rule_Predicateadvanced_In = 442
		Rule_Predicateadvanced_In_Lparen_Rparen2 = 443
		Rule_Predicateadvanced_That_Lparen_Rparen = 444
		Rule_Predicateadvanced_Exists_Lparen_Rparen = 445
		Rule_Predicateadvanced_Is_In_Lparen_Rparen = 446
		''' <summary>
		''' The advanced arithmetic heads mirror the plain ones with a gap of 49: Plus is 455 and
		''' 504, Times is 458 and 507, unary Minus is 462 and 511. The Tilde alternative at 464 and
		''' 513 keeps the same gap.
		''' </summary>
		Rule_Predicateadvanced_Is_Distinct_From = 447
		Rule_Predicateadvanced = 448
		Rule_Optionaladditionallimitadvanced_Lt = 449
		Rule_Optionaladditionallimitadvanced_Lteq = 450
		Rule_Optionaladditionallimitadvanced_Eq = 451
		Rule_Optionaladditionallimitadvanced = 452
		Rule_Exclusiveoptional_Exclusive = 453
		Rule_Exclusiveoptional = 454
		Rule_Expressionadvanced_Plus = 455
		Rule_Expressionadvanced_Minus = 456
		Rule_Expressionadvanced = 457
		Rule_Multexpressionadvanced_Times = 458
		Rule_Multexpressionadvanced_Div = 459
		Rule_Multexpressionadvanced_Percent = 460
		Rule_Multexpressionadvanced = 461
		Rule_Unaryexpadvanced_Minus = 462
		''' <summary>
		''' Plain predicate alternatives. Their order matches the advanced list except for the
		''' missing Is_In, as the numbers above trace.
		''' </summary>
		Rule_Unaryexpadvanced_Plus = 463
		Rule_Unaryexpadvanced_Tilde = 464
		Rule_Unaryexpadvanced = 465
		Rule_Predicateconcat_And = 466
		Rule_Predicateconcat_Or = 467
		Rule_Predicateconcat = 468
		Rule_Not_Not = 469
		Rule_Not = 470
		Rule_Predicate_Eq = 471
		Rule_Predicate_Lt = 472
		Rule_Predicate_Lteq = 473
		Rule_Predicate_Gt = 474
		Rule_Predicate_Gteq = 475
		Rule_Predicate_Ltgt = 476
		Rule_Predicate_Exclameq = 477
		Rule_Predicate_Ends_With = 478
		Rule_Predicate_Starts_With = 479
		Rule_Predicate_Contains = 480
		Rule_Predicate_Ends_With_Lparen_Rparen = 481
		Rule_Predicate_Starts_With_Lparen_Rparen = 482
		Rule_Predicate_Contains_Lparen_Rparen = 483
		Rule_Predicate_Like = 484
		Rule_Predicate_Between_And = 485
		Rule_Predicate_Is_Null = 486
		Rule_Predicate_Is_Undefined = 487
		Rule_Predicate_Is_Select_all = 488
		Rule_Predicate_In_Lparen_Rparen = 489
		Rule_Predicate_In = 490
		Rule_Predicate_In_Lparen_Rparen2 = 491
		Rule_Predicate_That_Lparen_Rparen = 492
		Rule_Predicate_Exists_Lparen_Rparen = 493
		''' <summary>
		''' Expressionlist lists its Comma alternative first (502, 503). Expressionorpredicatelist
		''' at 527 and 528 does the reverse, so member order follows the grammar rather than a fixed
		''' naming habit.
		''' </summary>
		Rule_Predicate_Is_Distinct_From = 494
		Rule_Predicate = 495
		Rule_Optionaladditionallimit_Lt = 496
		Rule_Optionaladditionallimit_Lteq = 497
		Rule_Optionaladditionallimit_Eq = 498
		Rule_Optionaladditionallimit = 499
		Rule_Thatsubquery = 500
		Rule_Thatsubquery2 = 501
		Rule_Expressionlist_Comma = 502
		Rule_Expressionlist = 503
		Rule_Expression_Plus = 504
		Rule_Expression_Minus = 505
		Rule_Expression = 506
		Rule_Multexpression_Times = 507
		Rule_Multexpression_Div = 508
		Rule_Multexpression_Percent = 509
		''' <summary>
		''' Collationname has two alternatives that are far apart: Identifier at 518 and Default at
		''' 979.
		''' </summary>
		Rule_Multexpression = 510
		Rule_Unaryexp_Minus = 511
		Rule_Unaryexp_Plus = 512
		Rule_Unaryexp_Tilde = 513
		Rule_Unaryexp = 514
		Rule_Collation_Collate = 515
		Rule_Optionalcollation = 516
		Rule_Optionalcollation2 = 517
		Rule_Collationname_Identifier = 518
		Rule_Columnfilterclause_Where_Lparen_Rparen = 519
		Rule_Columnfilterclause_Case_Lparen_Rparen = 520
		''' <summary>
		''' Specialfunction spans 529 to 535. Indexes 531 and 534 both carry one pair of
		''' parentheses, while 532 and 533 add one and two commas. The number of arguments in the
		''' call is therefore readable from the index alone.
		''' </summary>
		Rule_Columnfilterclause_Filter_Lparen_Rparen = 521
		Rule_Columnfilterclause = 522
		Rule_Additionaltable_Using_Lparen_Rparen = 523
		Rule_Additionaltable = 524
		Rule_Emptyableexpressionorpredicatelist = 525
		Rule_Emptyableexpressionorpredicatelist2 = 526
		Rule_Expressionorpredicatelist = 527
		Rule_Expressionorpredicatelist_Comma = 528
		Rule_Specialfunction_Cast_Lparen_As_Rparen = 529
		Rule_Specialfunction_Convert_Lparen_Comma_Rparen = 530
		Rule_Specialfunction_Lparen_Rparen = 531
		Rule_Specialfunction_Lparen_Comma_Rparen = 532
		Rule_Specialfunction_Lparen_Comma_Comma_Rparen = 533
		Rule_Specialfunction_Lparen_Rparen2 = 534
		Rule_Specialfunction = 535
		Rule_Specialfunctionname_Left = 536
		Rule_Specialfunctionname_Right = 537
		Rule_Specialfunctionname_Replace = 538
		Rule_Specialfunctionname_Concat = 539
		Rule_Optionalover = 540
		Rule_Optionalover2 = 541
		Rule_Over_Over_Lparen_Rparen = 542
		Rule_Overdefinition = 543
		Rule_Dbfunction = 544
		Rule_Dbfunction2 = 545
		Rule_String_agg_String_agg_Lparen_Rparen = 546
		Rule_Withingroup_Within_Group_Lparen_Order_By_Rparen = 547
		Rule_Withingroup = 548
		Rule_Partitionlist = 549
		Rule_Partitionlist2 = 550
		Rule_Optionalcolumnnamelist = 551
		Rule_Optionalcolumnnamelist2 = 552
		Rule_Partitionword_Partition = 553
		Rule_Optionalby_By = 554
		Rule_Optionalby = 555
		Rule_Framing = 556
		Rule_Framing_Previous_Rows = 557
		Rule_Framing_All_Rows = 558
		Rule_Framing_Next_Row = 559
		Rule_Framing_Previous_Row = 560
		Rule_Framing2 = 561
		Rule_Frametype_Rows = 562
		Rule_Frametype_Range = 563
		Rule_Framerange = 564
		''' <summary>
		''' Case spans 573 to 576: a CASE ... END block, then three Iflparen forms taking none, one
		''' or two commas inside the parentheses.
		''' </summary>
		Rule_Framerange2 = 565
		Rule_Start = 566
		Rule_Between_Between_And = 567
		Rule_Bound_Unbounded_Preceding = 568
		Rule_Bound_Integerliteral_Preceding = 569
		Rule_Bound_Current_Row = 570
		Rule_Bound_Integerliteral_Following = 571
		Rule_Bound_Unbounded_Following = 572
		Rule_Case_Case_End = 573
		Rule_Case_Iflparen_Rparen = 574
		Rule_Case_Iflparen_Comma_Rparen = 575
		Rule_Case_Iflparen_Comma_Comma_Rparen = 576
		''' <summary>
		''' Indexes 585 to 588 are four alternatives of one head, each a single distinct keyword
		''' token, so the matched keyword can be recovered from the index without reading the token
		''' text.
		''' </summary>
		Rule_Casetype = 577
		Rule_Casetype2 = 578
		Rule_Casewhenlist = 579
		Rule_Casewhenlist2 = 580
		''' <summary>
		''' Indexes 589 to 594 are six alternatives of one head, each a single keyword. As with the
		''' previous run, the index alone tells which keyword was written.
		''' </summary>
		Rule_Casewhen_When_Then = 581
		Rule_Casewhen_Value_When = 582
		Rule_Caseelse_Else = 583
		Rule_Caseelse = 584
		Rule_Tdfunctionname_Td = 585
		Rule_Tdfunctionname_Ytd = 586
		Rule_Tdfunctionname_Qtd = 587
		Rule_Tdfunctionname_Mtd = 588
		Rule_Iiffunction_Iif = 589
		Rule_Iiffunction_Sumif = 590
		Rule_Iiffunction_Maxif = 591
		Rule_Iiffunction_Minif = 592
		Rule_Iiffunction_Countif = 593
		Rule_Iiffunction_Avgif = 594
		Rule_Style_Comma_Integerliteral = 595
		Rule_Style_Comma = 596
		Rule_Style = 597
		Rule_Functionarguments_Lparen_Rparen = 598
		Rule_Distinct_Distinct = 599
		Rule_Distinct = 600
		''' <summary>
		''' Soloifstm (609) and Ifelsestm (610) are different heads that both start with If, so the
		''' head, not the terminal, is what tells them apart.
		''' </summary>
		Rule_Argumentlist_Comma = 601
		Rule_Argumentlist = 602
		Rule_Argumentlist2 = 603
		Rule_Argumentitem_Times = 604
		Rule_Argumentitem = 605
		Rule_Windowargument = 606
		Rule_Foreachclause_For_Each = 607
		Rule_Foreachclause = 608
		Rule_Soloifstm_If = 609
		Rule_Ifelsestm_If = 610
		Rule_Else_Else = 611
		Rule_Else = 612
		Rule_Whilestm_While = 613
		Rule_Breakstm_Break = 614
		Rule_Deletestm_Delete_From = 615
		Rule_Deletestm_Delete = 616
		Rule_Truncatestm_Truncate_Table = 617
		Rule_Insertstm_Insert_Lparen_Rparen = 618
		Rule_Insertstm_Insert = 619
		Rule_Insertvalues_Values_Lparen_Rparen = 620
		Rule_Insertvalues = 621
		Rule_Bulkinsertstm_Bulk_Insert_From = 622
		Rule_Withbulkinsertoptions_With_Lparen_Rparen = 623
		Rule_Withbulkinsertoptions_Semi = 624
		Rule_Bulkparametername_Identifier = 625
		Rule_Bulkparameter = 626
		Rule_Bulkparameter_Eq = 627
		Rule_Bulkparameterlist_Comma = 628
		''' <summary>
		''' The Deleteandinsert and Truncateandinsert tokens appear both as statements here (637,
		''' 638) and as load types at 703 and 704. Each pair is separate, so a handler for one does
		''' not see the other.
		''' </summary>
		Rule_Bulkparameterlist = 629
		Rule_Truncateordeleteand_Truncate_And = 630
		Rule_Truncateordeleteand_Delete_And = 631
		Rule_Truncateordeleteand = 632
		Rule_Updatestm_Update_Set = 633
		Rule_Updatestm_Update = 634
		Rule_Updatestm_Updateall = 635
		Rule_Updatestm_Updatehistory = 636
		Rule_Deleteandinsertstm_Deleteandinsert = 637
		Rule_Truncateandinsertstm_Truncateandinsert = 638
		Rule_Mergestm_Merge_Using_On = 639
		Rule_Mergestm_Merge = 640
		Rule_Etlbasicoptions = 641
		''' <summary>
		''' Mergetype has six keyword alternatives, 650 to 656, plus the terminal-free alternative
		''' at 657.
		''' </summary>
		Rule_Optionalidentity_Lparen_Rparen = 642
		Rule_Optionalidentity = 643
		Rule_Noaudit_No_audit = 644
		Rule_Noaudit = 645
		Rule_Nobk_No_bk = 646
		Rule_Nobk = 647
		Rule_Noalter_No_alter = 648
		Rule_Noalter = 649
		Rule_Mergetype_Upsert = 650
		Rule_Mergetype_Clone = 651
		Rule_Mergetype_Soft_Delete = 652
		Rule_Mergetype_History = 653
		Rule_Mergetype_All = 654
		Rule_Mergetype_Incremental = 655
		Rule_Mergetype_Update = 656
		Rule_Mergetype = 657
		Rule_Tableasalias = 658
		Rule_Tableasalias_As = 659
		Rule_Whenmatched_Whenmatched_Then_Update_Set = 660
		Rule_Whenmatched = 661
		Rule_Whenmatchedand_And = 662
		Rule_Whenmatchedand = 663
		Rule_Whennotmatched_Whennotmatchedthen_Insert_Lparen_Rparen_Values_Lparen_Rparen = 664
		Rule_Whennotmatched = 665
		Rule_Whennotmatchedbysource_Whennotmatchedbysource_Then = 666
		Rule_Whennotmatchedbysource = 667
		Rule_Whennotmatchedbysourceaction_Update_Set = 668
		Rule_Whennotmatchedbysourceaction_Delete = 669
		Rule_All_All = 670
		Rule_All = 671
		Rule_Into_Into = 672
		Rule_Into = 673
		Rule_Partition_Partition_Lparen_Rparen = 674
		Rule_Optionalpartition = 675
		Rule_Optionalpartition2 = 676
		Rule_Optionalfrom_From = 677
		Rule_Optionalfrom = 678
		Rule_Declarestrategystm_Declare_Strategy = 679
		Rule_Strategy = 680
		Rule_Strategyproperties = 681
		Rule_Strategyproperties2 = 682
		Rule_Strategypropertylist = 683
		Rule_Strategypropertylist2 = 684
		Rule_Strategyproperty = 685
		Rule_Strategyproperty2 = 686
		Rule_Strategycolumns_Table_Lparen_Rparen = 687
		Rule_Additem_Add = 688
		Rule_Additem_Booleanliteral_Add = 689
		Rule_Itemtype_Columns = 690
		Rule_Itemtype_Business_Key = 691
		''' <summary>
		''' Loadtype has eight alternatives, 700 to 707, and every one carries a keyword. Unlike
		''' most heads, it has no terminal-free alternative here.
		''' </summary>
		Rule_Itemtype_Create_Table = 692
		Rule_Strategyname_Identifier = 693
		Rule_Loadstm_Load_With = 694
		Rule_Optionalcreatecolumns_Lparen_Rparen = 695
		Rule_Optionalcreatecolumns = 696
		Rule_Source = 697
		Rule_Source_Lparen_Rparen = 698
		Rule_Source2 = 699
		Rule_Loadtype_Update = 700
		''' <summary>
		''' The two alternatives at 709 and 710 share their opening tokens and differ only in the
		''' final Update or Delete terminal.
		''' </summary>
		Rule_Loadtype_Merge = 701
		Rule_Loadtype_Insert = 702
		Rule_Loadtype_Deleteandinsert = 703
		Rule_Loadtype_Truncateandinsert = 704
		Rule_Loadtype_Updatehistory = 705
		Rule_Loadtype_Updateall = 706
		Rule_Loadtype_Delete = 707
		Rule_Etloptions = 708
		Rule_Whenmatchedclause_Whenmatched_And_Then_Update = 709
		Rule_Whenmatchedclause_Whenmatched_And_Then_Delete = 710
		Rule_Whenmatchedclause = 711
		Rule_Settingmodifiedclause_Whenmodified_Then_Set = 712
		Rule_Settingmodifiedclause = 713
		Rule_Settingupdateclause_Whenupdate_Then_Set = 714
		Rule_Settingupdateclause = 715
		Rule_Settinginsertclause_Wheninsert_Then_Set = 716
		Rule_Settinginsertclause = 717
		Rule_Settingdeleteclause_Whenmissing_Then_Set = 718
		Rule_Settingdeleteclause_Whenmissing_Then_Delete = 719
		Rule_Settingdeleteclause = 720
		Rule_Dropviewstm_Drop_View = 721
		Rule_Createviewstm_Create_View = 722
		Rule_View = 723
		Rule_Viewcontent = 724
		Rule_Viewcontent2 = 725
		Rule_Viewname_Identifier = 726
		Rule_Dropextendedpropertystm_Drop_Extended_Property_On_Procedure = 727
		Rule_Createextendedpropertystm_Create_Extended_Property_On_Procedure_With_Value = 728
		Rule_Extendedpropertyname_Identifier = 729
		Rule_Dropprocedurestm_Drop_Procedure = 730
		Rule_Createprocedurestm_Create_Procedure = 731
		Rule_Proceduretype_Main = 732
		Rule_Proceduretype = 733
		Rule_Procedure = 734
		Rule_Optionalprocedurename = 735
		Rule_Optionalprocedurename2 = 736
		Rule_Procedurebody = 737
		Rule_Procedurebody2 = 738
		Rule_Procedurebody3 = 739
		Rule_Procedureparams_Lparen_Rparen = 740
		Rule_Procedureparams = 741
		Rule_Procedurename_Identifier = 742
		Rule_Functionname_Identifier = 743
		Rule_Withoutlogger_Without_Logger = 744
		Rule_Withoutlogger = 745
		Rule_Parameterlist_Comma = 746
		Rule_Parameterlist = 747
		Rule_Parameterlist2 = 748
		Rule_Parameter = 749
		Rule_Parameter2 = 750
		Rule_Output_Out = 751
		Rule_Output_Output = 752
		Rule_Output = 753
		Rule_As_As = 754
		Rule_As_Is = 755
		Rule_As = 756
		Rule_Defaultvalue_Eq = 757
		Rule_Defaultvalue = 758
		Rule_Dropfunctionstm_Drop_Function = 759
		Rule_Createfunctionstm_Create_Function = 760
		Rule_Function_Lparen_Rparen_Returns = 761
		Rule_Function_Lparen_Rparen_Returns_Table = 762
		Rule_Returnstm_Return = 763
		Rule_Returnstm_Return2 = 764
		Rule_Functionbody = 765
		Rule_Functionbody2 = 766
		Rule_Declarelogger_Declare_Semi = 767
		Rule_Logger_Logger = 768
		''' <summary>
		''' Clausetype has four terminal-free alternatives (777 to 780). The heads at 781 to 786
		''' that follow each carry one keyword.
		''' </summary>
		Rule_Default_Default = 769
		Rule_Default = 770
		Rule_Loggername_Identifier = 771
		Rule_Optionalparameterlist_Lparen_Rparen = 772
		Rule_Optionalparameterlist = 773
		Rule_Loggerclauselist = 774
		Rule_Loggerclauselist2 = 775
		Rule_Loggerclause_Begin_End = 776
		Rule_Clausetype = 777
		Rule_Clausetype2 = 778
		Rule_Clausetype3 = 779
		Rule_Clausetype4 = 780
		Rule_Procedureinit_Procedure = 781
		Rule_Procedurefinalizization_Procedure = 782
		Rule_Statementinit_Statement = 783
		Rule_Statementfinalizization_Statement = 784
		Rule_Initialization_Initialization = 785
		Rule_Finalization_Finalization = 786
		Rule_Declarestm_Declare = 787
		Rule_Declarelist = 788
		Rule_Declarelist2 = 789
		Rule_Optionaldeclarelist = 790
		Rule_Optionaldeclarelist2 = 791
		Rule_Variabledeclaration = 792
		''' <summary>
		''' A variable name reduces through this single Identifier alternative. It has no sibling
		''' alternatives, so this one index covers the whole head.
		''' </summary>
		Rule_Variabledeclaration_Eq = 793
		Rule_Variabledeclarationlist_Comma = 794
		Rule_Variabledeclarationlist = 795
		Rule_Onoff_On = 796
		Rule_Onoff_Off = 797
		Rule_Onoff = 798
		Rule_Setstm_Set = 799
		Rule_Setstm_Set2 = 800
		Rule_Variablename_Identifier = 801
		Rule_Executestm = 802
		Rule_Executestm_Eq = 803
		Rule_Executeprocedurename = 804
		''' <summary>
		''' Createtablestm spans two alternatives: with a parenthesized column list (813) and
		''' without one (814).
		''' </summary>
		Rule_Executeprocedurename_Load = 805
		Rule_Executeword_Execute = 806
		Rule_Executeword_Exec = 807
		Rule_Execparams_Comma = 808
		Rule_Execparams = 809
		Rule_Execparams2 = 810
		Rule_Execparam = 811
		Rule_Execparam_Eq = 812
		Rule_Createtablestm_Create_Table_Lparen_Rparen = 813
		Rule_Createtablestm_Create_Table = 814
		Rule_Fact_Fact = 815
		Rule_Fact = 816
		Rule_Optionalrows = 817
		Rule_Optionalrows2 = 818
		Rule_Droptablestm_Drop_Table = 819
		Rule_Oralterorreplace_Or_Alter = 820
		Rule_Oralterorreplace_Or_Replace = 821
		Rule_Oralterorreplace = 822
		Rule_Ifexists_If_Exists = 823
		Rule_Ifexists = 824
		Rule_Ifnotexists_If_Not_Exists = 825
		Rule_Ifnotexists = 826
		Rule_Createcolumnlist_Comma = 827
		Rule_Createcolumnlist = 828
		Rule_Createcolumn = 829
		Rule_Createcolumn2 = 830
		Rule_Tableconstraint_Constraint = 831
		Rule_Tableconstraint_Index = 832
		Rule_Tableconstraint = 833
		Rule_Optionalconstraintname = 834
		Rule_Optionalconstraintname2 = 835
		Rule_Constraintname_Identifier = 836
		Rule_Tableconstraintdefinition = 837
		Rule_Tableconstraintdefinition2 = 838
		Rule_Tableconstraintdefinition3 = 839
		Rule_Tableconstraintdefinition4 = 840
		Rule_Columndefinition = 841
		Rule_Createcolumndefinition = 842
		Rule_Createcolumndefinition_As = 843
		Rule_Optionaltype = 844
		Rule_Optionaltype2 = 845
		Rule_Optionalconstraintlist = 846
		Rule_Optionalconstraintlist2 = 847
		Rule_Constraintlist = 848
		Rule_Constraintlist2 = 849
		Rule_Checkconstraint_Check_Lparen_Rparen = 850
		Rule_Columnconstraint = 851
		Rule_Columnconstraint2 = 852
		Rule_Columnconstraint3 = 853
		''' <summary>
		''' The sign of an integer value comes from the alternative: an explicit minus (862), an
		''' explicit plus (863) or no sign (864).
		''' </summary>
		Rule_Columnconstraint4 = 854
		Rule_Columnconstraint5 = 855
		Rule_Columnconstraint6 = 856
		Rule_Nullnotnull_Null = 857
		Rule_Nullnotnull_Not_Null = 858
		Rule_Identityconstraint_Identity = 859
		Rule_Identityconstraint_Identity_Lparen_Comma_Rparen = 860
		Rule_Identityconstraint_Auto_increment = 861
		Rule_Integervalue_Minus_Integerliteral = 862
		Rule_Integervalue_Plus_Integerliteral = 863
		Rule_Integervalue_Integerliteral = 864
		Rule_Defaultconstraint_Default = 865
		Rule_Uniqueconstraint = 866
		Rule_Uniquetype_Primary_Key = 867
		Rule_Uniquetype_Unique = 868
		Rule_Uniquetype_Nonunique = 869
		Rule_Clusteredtype_Clustered = 870
		Rule_Clusteredtype_Nonclustered = 871
		Rule_Clusteredtype = 872
		Rule_Constraintcolumns_Lparen_Rparen = 873
		Rule_Constraintcolumns = 874
		Rule_Foreignconstraint_References = 875
		''' <summary>
		''' This single alternative spells out five terminals in order (Alter, Table, Constraint,
		''' All). The exact token sequence is therefore fixed by this one index.
		''' </summary>
		Rule_Defaultcolumnconstraint_For = 876
		Rule_Optionalforeignkey_Foreign_Key_Lparen_Rparen = 877
		Rule_Optionalforeignkey = 878
		Rule_Referencedcolumns_Lparen_Rparen = 879
		Rule_Referencedcolumns = 880
		Rule_Constraintcolumnlist_Comma = 881
		Rule_Constraintcolumnlist = 882
		Rule_Constraintcolumn = 883
		Rule_Altertableallconstraintsstm_Alter_Table_Constraint_All = 884
		Rule_Checkornocheck_Check = 885
		Rule_Checkornocheck_Nocheck = 886
		Rule_Withcheckornocheck_With_Check = 887
		Rule_Withcheckornocheck_With_Nocheck = 888
		Rule_Withcheckornocheck = 889
		Rule_Ondelete_On_Delete = 890
		Rule_Ondelete = 891
		Rule_Ondeleteoption_Cascade = 892
		Rule_Ondeleteoption_Set_Null = 893
		Rule_Ondeleteoption_Set_Default = 894
		Rule_Ondeleteoption_Noaction = 895
		Rule_Altertablestm_Alter_Table = 896
		Rule_Tablealteration_Add = 897
		Rule_Tablealteration_Alter_Column = 898
		Rule_Tablealteration_Drop_Column = 899
		Rule_Tablealteration_Drop_Constraint = 900
		Rule_Tablealteration_Drop_Index = 901
		Rule_Tablealteration_Lparen_Rparen = 902
		Rule_Ifnotexistsorreplace_If_Not_Exists = 903
		Rule_Ifnotexistsorreplace_Or_Replace = 904
		Rule_Ifnotexistsorreplace = 905
		Rule_Username_Identifier = 906
		Rule_Createschemastm_Create_Schema = 907
		Rule_Createschemastm_Create_Schema_Authorization = 908
		Rule_Schemaname_Identifier = 909
		Rule_Dropschemastm_Drop_Schema = 910
		Rule_Executedynamicstm_Execute_Lparen_Rparen = 911
		Rule_Executedynamicsqlstm_Execute_Dynamic = 912
		Rule_Printstm_Print = 913
		Rule_Assertstm_Assert_Else = 914
		Rule_Assertstm_Assert = 915
		Rule_Assertelse = 916
		Rule_Assertelse2 = 917
		Rule_Assertelse3 = 918
		Rule_Assertsnowflake_Snowflake = 919
		Rule_Assertcondition = 920
		Rule_Assertcondition2 = 921
		Rule_Assertpredicate = 922
		Rule_Assertexists_That_Exists = 923
		Rule_Allrows_All_Rows = 924
		Rule_Allrows = 925
		Rule_Optionalindexname = 926
		Rule_Optionalindexname2 = 927
		Rule_Indexname_Identifier = 928
		Rule_Dropindexstm_Drop_Index_On = 929
		Rule_Createindexstm_Create_Index_On_Lparen_Rparen = 930
		Rule_Unique_Unique = 931
		Rule_Unique = 932
		Rule_Orreplace_Or_Replace = 933
		Rule_Orreplace_Or_Alter = 934
		Rule_Orreplace = 935
		Rule_Includeindexcolumns_Include_Lparen_Rparen = 936
		Rule_Includeindexcolumns = 937
		Rule_Partialindex_Where = 938
		Rule_Partialindex = 939
		Rule_Dbname_Identifier = 940
		Rule_Createdatabasestm_Create_Database = 941
		Rule_Dropdatabasestm_Drop_Database = 942
		Rule_Alterdatabasestm_Alter_Database = 943
		Rule_Databasealteration = 944
		Rule_Databasealteration_Set_Semi = 945
		Rule_Databaseparameter_Identifier = 946
		Rule_Databaseparametervalue_On = 947
		Rule_Databaseparametervalue_Off = 948
		Rule_Databaseparametervalue = 949
		Rule_Alterdatabasetermination_With = 950
		Rule_Alterdatabasetermination = 951
		Rule_Termination_No_wait = 952
		Rule_Termination_Rollback_Immediate = 953
		Rule_Usedatabasestm_Use = 954
		''' <summary>
		''' Line has four terminal-free alternatives, from 963 to 966, distinguished only by their
		''' suffixes.
		''' </summary>
		Rule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen = 955
		Rule_Updatestatisticsstm_Updatestatistics = 956
		Rule_Indexlist_Comma = 957
		Rule_Indexlist = 958
		Rule_Optionalindexlist_Lparen_Rparen = 959
		Rule_Optionalindexlist = 960
		Rule_Fullscanoption_Withfullscan = 961
		Rule_Fullscanoption = 962
		Rule_Line = 963
		Rule_Line2 = 964
		Rule_Line3 = 965
		Rule_Line4 = 966
		''' <summary>
		''' This is the last index of the unbroken run from 0 to 975. Each of the four members below
		''' belongs to a head that already has members above: Objectliteral, Columns and
		''' Collationname.
		''' </summary>
		Rule_Propertynameequal_Set_property_name_equal = 967
		Rule_Lineliteral = 968
		Rule_Lineliteral2 = 969
		Rule_Objectlinelist = 970
		Rule_Objectlinelist2 = 971
		Rule_Objectline = 972
		Rule_Objectline2 = 973
		Rule_Optionalstring = 974
		Rule_Optionalstring2 = 975
		''' <summary>
		''' Index 976 (statements as a property value: Items=(SELECT ...), Code=(INSERT ...;), as the
		''' SDL writer puts them). A rule added to the grammar needs its index added here, and a rule
		''' inserted anywhere before the end moves every index after it by one.
		''' </summary>
		Rule_Objectliteral_Lparen_Rparen = 976
		''' <summary>977: FILE '..' / URI '..' as a value (read by the Objectliteral builder).</summary>
		Rule_Objectliteral_Filelocation = 977
		''' <summary>978: all the columns and more after them (SELECT *, x).</summary>
		Rule_Columns_Times_Comma = 978
		''' <summary>979: COLLATE DEFAULT (read by the Identifier rule's builder).</summary>
		Rule_Collationname_Default = 979
	End Enum

End Class
