' Gives the abstract parser class built on Parser a private enumeration that names each symbol
' code from 0 to 719, so code inside the class can compare a symbol number with a readable member
' instead of a bare integer. The class is partial and MustInherit, so other declarations of the
' same class may add members, and only a derived class can be instantiated. A small Identifier
' subclass for database names follows; it fixes the identifier kind, so callers pass only the
' name. The enumeration and DbName share no state and can be changed independently. The import
' lets Parser be named without its namespace.
Imports Sydadex.Sql.GoldParser

Partial Friend MustInherit Class TemplateParser
    Inherits Parser

    ''' <summary>
    ''' Being Private and nested, the enumeration is visible in every partial declaration of
    ''' TemplateParser, which the compiler merges into one class, but not to derived classes or any
    ''' other type. Its underlying type is the default Integer because none is given. Every member
    ''' has an explicit value, so reordering lines changes nothing. Editing a number changes the
    ''' meaning of every comparison made against that member.
    ''' </summary>
    Private Enum SymbolConstants
        ''' <summary>
        ''' Values run without gaps or repeats from 0 here to 719 at the last member, 720 members in
        ''' all, each exactly one above the member before it. Because of this, a value can be read
        ''' from a member's place in the list: SYMBOL_LPAREN is the thirteenth member and so holds
        ''' 12.
        ''' </summary>
        SYMBOL_EOF = 0
        SYMBOL_ERROR = 1
        SYMBOL_COMMENT = 2
        SYMBOL_NEWLINE = 3
        ''' <summary>
        ''' Codes 0 through 4 carry names for end of input, error, comment, newline and whitespace
        ''' rather than operator or word names. Every other code in the list is 5 or higher.
        ''' </summary>
        SYMBOL_WHITESPACE = 4
        ''' <summary>
        ''' Codes 5 through 31 have names built from operator and punctuation words. From 32 onward
        ''' the names are word-like.
        ''' </summary>
        SYMBOL_MINUSMINUS = 5
        SYMBOL_TIMESDIV = 6
        SYMBOL_DIVTIMES = 7
        ''' <summary>
        ''' The operator run is not sorted by name: SYMBOL_MINUSMINUS at 5 comes before SYMBOL_MINUS
        ''' at 8, and SYMBOL_EXCLAMEQ at 9 sits nineteen codes before SYMBOL_EQ at 28. In this
        ''' stretch a code cannot be worked out from alphabetical position.
        ''' </summary>
        SYMBOL_MINUS = 8
        SYMBOL_EXCLAMEQ = 9
        SYMBOL_NUMNUMNUM = 10
        SYMBOL_PERCENT = 11
        SYMBOL_LPAREN = 12
        SYMBOL_LPARENMAXRPAREN = 13
        SYMBOL_RPAREN = 14
        SYMBOL_TIMES = 15
        SYMBOL_COMMA = 16
        SYMBOL_DIV = 17
        SYMBOL_SEMI = 18
        SYMBOL_QUESTION = 19
        SYMBOL_LBRACE = 20
        SYMBOL_RBRACE = 21
        SYMBOL_TILDE = 22
        SYMBOL_PLUS = 23
        SYMBOL_LT = 24
        SYMBOL_LTLT = 25
        ''' <summary>
        ''' A name that joins two operator words is a member with its own code, not a combination of
        ''' its parts. SYMBOL_LTEQ is 26, while SYMBOL_LT is 24 and SYMBOL_EQ is 28, so no
        ''' arithmetic on the single codes yields the joined one.
        ''' </summary>
        SYMBOL_LTEQ = 26
        SYMBOL_LTGT = 27
        SYMBOL_EQ = 28
        SYMBOL_GT = 29
        SYMBOL_GTEQ = 30
        SYMBOL_GTGT = 31
        ''' <summary>
        ''' From SYMBOL_ADD at 32 to SYMBOL_YTD at 285, members largely follow the alphabetical
        ''' order of their names. If a new name is placed at its alphabetical position, it does not
        ''' receive the next free number by itself. Its explicit value must be chosen so that no
        ''' existing code is reused.
        ''' </summary>
        SYMBOL_ADD = 32
        SYMBOL_ALL = 33
        SYMBOL_ALTER = 34
        SYMBOL_AND = 35
        SYMBOL_ANTI = 36
        SYMBOL_APPLY = 37
        SYMBOL_ARRAY = 38
        SYMBOL_AS = 39
        SYMBOL_ASC = 40
        SYMBOL_ASSERT = 41
        SYMBOL_ASYNC = 42
        SYMBOL_AUTHORIZATION = 43
        SYMBOL_AUTO_INCREMENT = 44
        SYMBOL_AVGIF = 45
        SYMBOL_BEGIN = 46
        SYMBOL_BEGINCATCH = 47
        SYMBOL_BETWEEN = 48
        ''' <summary>
        ''' Literal kinds are mixed in with the other word names rather than grouped.
        ''' SYMBOL_BOOLEANLITERAL is 49, SYMBOL_DATELITERAL 82, SYMBOL_HEXLITERAL 125,
        ''' SYMBOL_INTEGERLITERAL 141, SYMBOL_REALLITERAL 211 and SYMBOL_STRINGLITERAL 242. A single
        ''' lower and upper bound therefore cannot select all of them without also catching
        ''' unrelated codes.
        ''' </summary>
        SYMBOL_BOOLEANLITERAL = 49
        SYMBOL_BREAK = 50
        SYMBOL_BUNDLE = 51
        SYMBOL_BY = 52
        SYMBOL_CALCULATE = 53
        SYMBOL_CASCADE = 54
        SYMBOL_CASE = 55
        SYMBOL_CAST = 56
        SYMBOL_CATCH = 57
        SYMBOL_CHECK = 58
        SYMBOL_CLONE = 59
        SYMBOL_CLUSTERED = 60
        SYMBOL_CMD = 61
        SYMBOL_COLLATE = 62
        SYMBOL_COLUMN = 63
        ''' <summary>
        ''' SYMBOL_COLUMN at 63 and SYMBOL_COLUMNS at 64 differ only by a plural, as do SYMBOL_ROW
        ''' at 221 and SYMBOL_ROWS at 222. Their suffixed repeats further down are SYMBOL_COLUMN2 at
        ''' 331, SYMBOL_COLUMNS2 at 344, SYMBOL_ROW2 at 607 and SYMBOL_ROWS2 at 610, each a separate
        ''' code.
        ''' </summary>
        SYMBOL_COLUMNS = 64
        SYMBOL_COMBINE = 65
        SYMBOL_COMMIT = 66
        SYMBOL_COMPARE = 67
        SYMBOL_COMPUTED = 68
        SYMBOL_CONSTRAINT = 69
        SYMBOL_CONTAINS = 70
        SYMBOL_CONTINUE = 71
        SYMBOL_CONVERT = 72
        SYMBOL_COUNTIF = 73
        SYMBOL_CREATE = 74
        SYMBOL_CRONO_DESERIALIZE = 75
        SYMBOL_CRONO_DESERIALIZE_INTO = 76
        SYMBOL_CROSS = 77
        SYMBOL_CSV = 78
        SYMBOL_CURRENT = 79
        SYMBOL_DATABASE = 80
        SYMBOL_DATASET = 81
        SYMBOL_DATELITERAL = 82
        SYMBOL_DECLARE = 83
        SYMBOL_DEFAULT = 84
        ''' <summary>
        ''' A name that extends another still gets a code of its own. Examples are this member at 85
        ''' after SYMBOL_DEFAULT at 84, and SYMBOL_DELETEANDINSERT at 87 after SYMBOL_DELETE at 86.
        ''' A test for the shorter member never matches the longer one.
        ''' </summary>
        SYMBOL_DEFAULTMINUSVALUE = 85
        SYMBOL_DELETE = 86
        SYMBOL_DELETEANDINSERT = 87
        SYMBOL_DESC = 88
        SYMBOL_DICTIONARY = 89
        SYMBOL_DIRECTORY = 90
        SYMBOL_DISTINCT = 91
        SYMBOL_DROP = 92
        SYMBOL_DUPLICATES = 93
        SYMBOL_DYNAMIC = 94
        SYMBOL_EACH = 95
        SYMBOL_ELSE = 96
        SYMBOL_END = 97
        SYMBOL_ENDS = 98
        ''' <summary>
        ''' Visual Basic compares identifiers without regard to case and requires member names in an
        ''' enumeration to be unique. So when a word appears twice in the list, the later entry
        ''' takes a numeric suffix. SYMBOL_ERROR2 at 99 stands apart from SYMBOL_ERROR at 1, and
        ''' code testing for one does not match the other.
        ''' </summary>
        SYMBOL_ERROR2 = 99
        SYMBOL_EVALUATE = 100
        SYMBOL_EXCEL = 101
        SYMBOL_EXCL = 102
        SYMBOL_EXCLUSIVE = 103
        SYMBOL_EXEC = 104
        SYMBOL_EXECUTE = 105
        SYMBOL_EXISTS = 106
        SYMBOL_EXPORT = 107
        SYMBOL_EXPRESSION = 108
        SYMBOL_EXPRESSION_LIST = 109
        SYMBOL_EXTENDED = 110
        SYMBOL_FILE = 111
        SYMBOL_FILE_CONTENT = 112
        SYMBOL_FILTER = 113
        SYMBOL_FINALIZATION = 114
        SYMBOL_FOLLOWING = 115
        SYMBOL_FOR = 116
        SYMBOL_FOREIGN = 117
        SYMBOL_FROM = 118
        SYMBOL_FULL = 119
        SYMBOL_FUNCTION = 120
        SYMBOL_GET = 121
        SYMBOL_GLOBAL = 122
        SYMBOL_GROUP = 123
        SYMBOL_HAVING = 124
        SYMBOL_HEXLITERAL = 125
        SYMBOL_HISTORY = 126
        ''' <summary>
        ''' SYMBOL_IDENTIFIER at 127 and SYMBOL_IDENTITY at 128 are neighbours only because of their
        ''' alphabetical placement. Their codes carry no other relation.
        ''' </summary>
        SYMBOL_IDENTIFIER = 127
        SYMBOL_IDENTITY = 128
        SYMBOL_IF = 129
        SYMBOL_IFLPAREN = 130
        SYMBOL_IIF = 131
        SYMBOL_IMMEDIATE = 132
        SYMBOL_IN = 133
        SYMBOL_INCL = 134
        SYMBOL_INCLUDE = 135
        SYMBOL_INCLUSIVE = 136
        SYMBOL_INDEX = 137
        SYMBOL_INITIALIZATION = 138
        SYMBOL_INNER = 139
        SYMBOL_INSERT = 140
        SYMBOL_INTEGERLITERAL = 141
        SYMBOL_INTEGERS = 142
        ''' <summary>
        ''' SYMBOL_INTERPOLATEDTEXTLITERAL at 143 has no numeric link to SYMBOL_TEXTLITERAL at 246
        ''' or SYMBOL_TEXTLITERALVALUE at 655. Each is matched only by its own number.
        ''' </summary>
        SYMBOL_INTERPOLATEDTEXTLITERAL = 143
        SYMBOL_INTO = 144
        SYMBOL_IS = 145
        SYMBOL_JOIN = 146
        SYMBOL_KEY = 147
        SYMBOL_KILL = 148
        SYMBOL_LATERAL = 149
        SYMBOL_LEFT = 150
        SYMBOL_LIKE = 151
        SYMBOL_LIMIT = 152
        SYMBOL_LINKEDSERVER = 153
        SYMBOL_LIST = 154
        SYMBOL_LOAD = 155
        SYMBOL_LOGGER = 156
        SYMBOL_LOGIN = 157
        SYMBOL_MATERIALIZE = 158
        SYMBOL_MAXIF = 159
        SYMBOL_MEMBER = 160
        SYMBOL_MERGE = 161
        SYMBOL_MINIF = 162
        SYMBOL_MTD = 163
        SYMBOL_NAMES = 164
        SYMBOL_NEW = 165
        SYMBOL_NEXT = 166
        SYMBOL_NOACTION = 167
        ''' <summary>
        ''' Visual Basic treats the underscore as part of a name, so names that differ only by one
        ''' coexist without a suffix. SYMBOL_NO_ALTER 168 and SYMBOL_NOALTER 514 are one such pair.
        ''' Others are SYMBOL_NO_AUDIT 169 and SYMBOL_NOAUDIT 515, SYMBOL_NO_BK 170 and SYMBOL_NOBK
        ''' 516, SYMBOL_NO_GROUP 171 and SYMBOL_NOGROUP 517, SYMBOL_NO_MERGE 172 and SYMBOL_NOMERGE
        ''' 518, and SYMBOL_NO_WAIT 173 and SYMBOL_NOWAIT 180. Choosing the wrong spelling compiles
        ''' and silently tests another code.
        ''' </summary>
        SYMBOL_NO_ALTER = 168
        SYMBOL_NO_AUDIT = 169
        SYMBOL_NO_BK = 170
        SYMBOL_NO_GROUP = 171
        SYMBOL_NO_MERGE = 172
        SYMBOL_NO_WAIT = 173
        SYMBOL_NOCHECK = 174
        SYMBOL_NOMINUSMERGE = 175
        SYMBOL_NONCLUSTERED = 176
        SYMBOL_NONE = 177
        SYMBOL_NONUNIQUE = 178
        SYMBOL_NOT = 179
        SYMBOL_NOWAIT = 180
        SYMBOL_NULL = 181
        SYMBOL_OBJECT = 182
        SYMBOL_OBJECT_TYPE = 183
        SYMBOL_OFF = 184
        SYMBOL_ON = 185
        SYMBOL_ONLY = 186
        SYMBOL_OPTION = 187
        SYMBOL_OR = 188
        SYMBOL_ORDER = 189
        SYMBOL_OUT = 190
        SYMBOL_OUTER = 191
        SYMBOL_OUTPUT = 192
        SYMBOL_OVER = 193
        SYMBOL_OVERWRITE = 194
        SYMBOL_PARALLEL = 195
        SYMBOL_PARAMETER_LIST = 196
        SYMBOL_PARTITION = 197
        ''' <summary>
        ''' Three members share the base word PERCENT: SYMBOL_PERCENT at 11, this one at 198 and
        ''' SYMBOL_PERCENT3 at 578. The suffix counts repeats of the word and bears no relation to
        ''' the code.
        ''' </summary>
        SYMBOL_PERCENT2 = 198
        SYMBOL_PRECEDING = 199
        SYMBOL_PREVIOUS = 200
        SYMBOL_PRIMARY = 201
        SYMBOL_PRINT = 202
        SYMBOL_PROCEDURE = 203
        SYMBOL_PROPERTY = 204
        SYMBOL_QTD = 205
        SYMBOL_QUALIFY = 206
        SYMBOL_RAISE = 207
        SYMBOL_RAISERROR = 208
        SYMBOL_RANGE = 209
        SYMBOL_RAW = 210
        SYMBOL_REALLITERAL = 211
        SYMBOL_REFERENCES = 212
        SYMBOL_REMOTE = 213
        SYMBOL_REMOVE = 214
        SYMBOL_REPLACE = 215
        SYMBOL_RETURN = 216
        SYMBOL_RETURNS = 217
        SYMBOL_RIGHT = 218
        SYMBOL_ROLE = 219
        SYMBOL_ROLLBACK = 220
        SYMBOL_ROW = 221
        SYMBOL_ROWS = 222
        SYMBOL_RUN = 223
        SYMBOL_SCD1 = 224
        SYMBOL_SCD2 = 225
        SYMBOL_SCHEMA = 226
        SYMBOL_SELECT = 227
        SYMBOL_SELECTDYNAMIC = 228
        SYMBOL_SELECT_ALL = 229
        ''' <summary>
        ''' This member is a separate code from SYMBOL_SEMI at 18, though the names differ only by
        ''' the suffix.
        ''' </summary>
        SYMBOL_SEMI2 = 230
        SYMBOL_SEPARATOR = 231
        SYMBOL_SET = 232
        SYMBOL_SKIP = 233
        SYMBOL_SNOWFLAKE = 234
        SYMBOL_SOFT = 235
        SYMBOL_SQL = 236
        SYMBOL_START = 237
        SYMBOL_STARTS = 238
        SYMBOL_STATEMENT = 239
        SYMBOL_STOP = 240
        SYMBOL_STRING_AGG = 241
        SYMBOL_STRINGLITERAL = 242
        SYMBOL_SUMIF = 243
        SYMBOL_TABLE = 244
        SYMBOL_TD = 245
        SYMBOL_TEXTLITERAL = 246
        SYMBOL_THAT = 247
        SYMBOL_THEN = 248
        SYMBOL_THROW = 249
        SYMBOL_TO = 250
        SYMBOL_TOP = 251
        SYMBOL_TRANSACTION = 252
        SYMBOL_TRUNCATE = 253
        SYMBOL_TRY = 254
        ''' <summary>
        ''' From here the codes exceed 255 and reach 719, so the underlying type must hold more than
        ''' a single byte. The default Integer does, but declaring the enumeration As Byte would
        ''' fail to compile because these constants cannot be represented.
        ''' </summary>
        SYMBOL_UNBOUNDED = 255
        SYMBOL_UNDEFINED = 256
        SYMBOL_UNION = 257
        SYMBOL_UNIQUE = 258
        SYMBOL_UNPIVOT = 259
        SYMBOL_UPDATE = 260
        SYMBOL_UPDATEALL = 261
        SYMBOL_UPDATEHISTORY = 262
        SYMBOL_UPDATESTATISTICS = 263
        SYMBOL_UPSERT = 264
        SYMBOL_URI = 265
        SYMBOL_USE = 266
        SYMBOL_USER = 267
        SYMBOL_USING = 268
        SYMBOL_VALUE = 269
        SYMBOL_VALUES = 270
        SYMBOL_VIEW = 271
        SYMBOL_VIRTUAL = 272
        SYMBOL_WAIT = 273
        SYMBOL_WHEN = 274
        SYMBOL_WHENMATCHED = 275
        SYMBOL_WHENNOTMATCHEDBYSOURCE = 276
        SYMBOL_WHENNOTMATCHEDTHEN = 277
        SYMBOL_WHERE = 278
        SYMBOL_WHILE = 279
        SYMBOL_WITH = 280
        SYMBOL_WITHFULLSCAN = 281
        SYMBOL_WITHIN = 282
        SYMBOL_WITHOUT = 283
        SYMBOL_WORKFLOW = 284
        ''' <summary>
        ''' This member ends the first alphabetical run at 285. The next member starts a second run
        ''' at 286.
        ''' </summary>
        SYMBOL_YTD = 285
        ''' <summary>
        ''' The second run covers 286 to 719 and is again mostly alphabetical. Its names describe
        ''' composite constructs such as statements, lists, clauses and options. A word already used
        ''' in the first run reappears here with a suffix, as SYMBOL_ALL2 at 288 does for SYMBOL_ALL
        ''' at 33.
        ''' </summary>
        SYMBOL_ACTIONSTM = 286
        SYMBOL_ADDITIONALTABLE = 287
        SYMBOL_ALL2 = 288
        SYMBOL_ALTERDATABASESTM = 289
        SYMBOL_ALTERDATABASETERMINATION = 290
        SYMBOL_ALTERROLESTM = 291
        SYMBOL_ALTERTABLEALLCONSTRAINTSSTM = 292
        SYMBOL_ALTERTABLESTM = 293
        SYMBOL_ALTERUSERSTM = 294
        SYMBOL_ARGUMENTITEM = 295
        SYMBOL_ARGUMENTLIST = 296
        SYMBOL_AS2 = 297
        SYMBOL_ASUSERROLE = 298
        SYMBOL_ASSERTELSE = 299
        SYMBOL_ASSERTEXISTS = 300
        SYMBOL_ASSERTSNOWFLAKESTM = 301
        SYMBOL_ASSERTSTM = 302
        SYMBOL_ASSIGMENT = 303
        SYMBOL_BEGINSTM = 304
        SYMBOL_BEGINTRYSTM = 305
        SYMBOL_BETWEEN2 = 306
        SYMBOL_BOUND = 307
        SYMBOL_BREAKSTM = 308
        SYMBOL_BUNDLE2 = 309
        SYMBOL_BUNDLETYPE = 310
        SYMBOL_CALCULATECOMBINE = 311
        SYMBOL_CASE2 = 312
        SYMBOL_CASEELSE = 313
        SYMBOL_CASETYPE = 314
        SYMBOL_CASEWHEN = 315
        SYMBOL_CASEWHENLIST = 316
        SYMBOL_CATCH2 = 317
        SYMBOL_CELL = 318
        SYMBOL_CELLLIST = 319
        SYMBOL_CHECKCONSTRAINT = 320
        SYMBOL_CHECKORNOCHECK = 321
        SYMBOL_CHECKSNOWFLAKE = 322
        SYMBOL_CHECKSNOWFLAKELIMIT = 323
        SYMBOL_CLAUSETYPE = 324
        SYMBOL_CLUSTEREDTYPE = 325
        SYMBOL_CMD2 = 326
        SYMBOL_CMDLITERAL = 327
        SYMBOL_CMDLITERALLIST = 328
        SYMBOL_COLLATION = 329
        SYMBOL_COLLATIONNAME = 330
        SYMBOL_COLUMN2 = 331
        SYMBOL_COLUMNALIAS = 332
        SYMBOL_COLUMNANDALIAS = 333
        SYMBOL_COLUMNANDALIASLIST = 334
        SYMBOL_COLUMNASSIGMENT = 335
        SYMBOL_COLUMNASSIGMENTLIST = 336
        SYMBOL_COLUMNCONSTRAINT = 337
        SYMBOL_COLUMNDEFINITION = 338
        SYMBOL_COLUMNFILTERCLAUSE = 339
        SYMBOL_COLUMNLIST = 340
        SYMBOL_COLUMNNAME = 341
        SYMBOL_COLUMNPROPERTIES = 342
        ''' <summary>
        ''' Alphabetical order is not strict in this run. SYMBOL_COLUMNNAMELIST at 343 follows
        ''' SYMBOL_COLUMNPROPERTIES at 342, and SYMBOL_DATABASEALTERATION at 380 follows
        ''' SYMBOL_DATASET2 at 379. Nothing that depends on sorted member names can rely on this
        ''' order.
        ''' </summary>
        SYMBOL_COLUMNNAMELIST = 343
        SYMBOL_COLUMNS2 = 344
        SYMBOL_COMBINEBY = 345
        SYMBOL_COMBINEOPTIONJOINTYPE = 346
        SYMBOL_COMBINEOPTIONS = 347
        SYMBOL_COMBINESTM = 348
        SYMBOL_COMMITSTM = 349
        SYMBOL_COMPARESTM = 350
        SYMBOL_CONSTRAINTCOLUMN = 351
        SYMBOL_CONSTRAINTCOLUMNLIST = 352
        SYMBOL_CONSTRAINTCOLUMNS = 353
        SYMBOL_CONSTRAINTLIST = 354
        SYMBOL_CONSTRAINTNAME = 355
        SYMBOL_CREATECOLUMN = 356
        SYMBOL_CREATECOLUMNDEFINITION = 357
        SYMBOL_CREATECOLUMNLIST = 358
        SYMBOL_CREATEDATABASESTM = 359
        SYMBOL_CREATEEXTENDEDPROPERTYSTM = 360
        SYMBOL_CREATEFUNCTIONSTM = 361
        SYMBOL_CREATEINDEXSTM = 362
        SYMBOL_CREATELINKEDSERVERSTM = 363
        SYMBOL_CREATELOGINSTM = 364
        SYMBOL_CREATEPROCEDURESTM = 365
        SYMBOL_CREATESCHEMASTM = 366
        SYMBOL_CREATESTM = 367
        SYMBOL_CREATETABLESTM = 368
        SYMBOL_CREATEUSERSTM = 369
        SYMBOL_CREATEVIEWSTM = 370
        SYMBOL_CROSSFROMTABLE = 371
        SYMBOL_CSV2 = 372
        SYMBOL_CUSTOMSELECT = 373
        SYMBOL_DATA = 374
        SYMBOL_DATAASSIGMENT = 375
        SYMBOL_DATAASSIGMENTLIST = 376
        SYMBOL_DATAITEM = 377
        SYMBOL_DATAITEMTYPE = 378
        SYMBOL_DATASET2 = 379
        SYMBOL_DATABASEALTERATION = 380
        SYMBOL_DATABASENAME = 381
        SYMBOL_DATABASEPARAMETER = 382
        SYMBOL_DATABASEPARAMETERVALUE = 383
        SYMBOL_DATASETTABLE = 384
        SYMBOL_DBFUNCTION = 385
        SYMBOL_DBNAME = 386
        SYMBOL_DDL = 387
        SYMBOL_DECLARATIONSTM = 388
        SYMBOL_DECLARELOGGER = 389
        SYMBOL_DECLARESTM = 390
        SYMBOL_DECLAREVIRTUALPROCEDURE = 391
        SYMBOL_DECLAREVIRTUALVIEW = 392
        SYMBOL_DEFAULT2 = 393
        SYMBOL_DEFAULTCOLUMNCONSTRAINT = 394
        SYMBOL_DEFAULTCOMBINEVALUE = 395
        SYMBOL_DEFAULTCONSTRAINT = 396
        SYMBOL_DEFAULTVALUE = 397
        SYMBOL_DELETEETLSTM = 398
        SYMBOL_DELETEFROMSTM = 399
        SYMBOL_DESERIALIZABLE = 400
        SYMBOL_DEVELOPMENT = 401
        SYMBOL_DICTIONARY2 = 402
        SYMBOL_DISTINCT2 = 403
        SYMBOL_DML = 404
        SYMBOL_DMLORDDL = 405
        SYMBOL_DROPDATABASESTM = 406
        SYMBOL_DROPEXTENDEDPROPERTYSTM = 407
        SYMBOL_DROPFUNCTIONSTM = 408
        SYMBOL_DROPINDEXSTM = 409
        SYMBOL_DROPLOGINSTM = 410
        SYMBOL_DROPPROCEDURESTM = 411
        SYMBOL_DROPSCHEMASTM = 412
        SYMBOL_DROPTABLESTM = 413
        SYMBOL_DROPUSERSTM = 414
        SYMBOL_DROPVIEWSTM = 415
        SYMBOL_DUPLICATES2 = 416
        SYMBOL_ELSE2 = 417
        SYMBOL_EMPTYABLEEXPRESSIONLIST = 418
        SYMBOL_EMPTYABLEEXPRESSIONORPREDICATELIST = 419
        SYMBOL_EMPTYABLELIST = 420
        SYMBOL_ERRORMODE = 421
        SYMBOL_ETLBASICOPTIONS = 422
        SYMBOL_ETLINSERTBASICOPTIONS = 423
        SYMBOL_ETLSTM = 424
        SYMBOL_EVALUATE2 = 425
        SYMBOL_EXCELDATASET = 426
        SYMBOL_EXCLUSIVE2 = 427
        SYMBOL_EXCLUSIVEOPTIONAL = 428
        SYMBOL_EXECPARAM = 429
        SYMBOL_EXECPARAMS = 430
        SYMBOL_EXECUTEDYNAMICSQLSTM = 431
        SYMBOL_EXECUTEDYNAMICSTM = 432
        SYMBOL_EXECUTESTM = 433
        SYMBOL_EXECUTEWORD = 434
        SYMBOL_EXPORT2 = 435
        SYMBOL_EXPORTEXCEL = 436
        SYMBOL_EXPRESSION2 = 437
        SYMBOL_EXPRESSIONADVANCED = 438
        SYMBOL_EXPRESSIONDEFINITION = 439
        ''' <summary>
        ''' SYMBOL_EXPRESSION_LIST at 109 and this member at 440 are told apart only by the
        ''' underscore. SYMBOL_EXPRESSION2 at 437 is the suffixed repeat of SYMBOL_EXPRESSION at
        ''' 108.
        ''' </summary>
        SYMBOL_EXPRESSIONLIST = 440
        SYMBOL_EXPRESSIONLISTOPTIONAL = 441
        SYMBOL_EXPRESSIONLISTVALUE = 442
        SYMBOL_EXPRESSIONLITERAL = 443
        SYMBOL_EXPRESSIONLITERALDEFINITION = 444
        SYMBOL_EXPRESSIONORPREDICATE = 445
        SYMBOL_EXPRESSIONORPREDICATELIST = 446
        SYMBOL_EXPRESSIONORROWS = 447
        SYMBOL_EXTENDEDPROPERTYNAME = 448
        SYMBOL_EXTENDEDPROPERTYTARGET = 449
        SYMBOL_EXTENDEDPROPERTYVALUE = 450
        SYMBOL_FILELOCATION = 451
        SYMBOL_FILELOCATIONORSTRING = 452
        SYMBOL_FINALIZATION2 = 453
        SYMBOL_FOREACHCLAUSE = 454
        SYMBOL_FOREIGNCONSTRAINT = 455
        SYMBOL_FRAMERANGE = 456
        SYMBOL_FRAMETYPE = 457
        SYMBOL_FRAMING = 458
        SYMBOL_FREESQLSTM = 459
        SYMBOL_FROMCLAUSE = 460
        SYMBOL_FROMTABLE = 461
        SYMBOL_FROMTABLELIST = 462
        SYMBOL_FULLSCANOPTION = 463
        SYMBOL_FUNCTION2 = 464
        SYMBOL_FUNCTIONARGUMENTS = 465
        SYMBOL_FUNCTIONARGUMENTSOPTIONAL = 466
        SYMBOL_FUNCTIONBODY = 467
        SYMBOL_FUNCTIONNAME = 468
        SYMBOL_GENERICLITERAL = 469
        SYMBOL_GROUPCLAUSE = 470
        SYMBOL_HAVINGCLAUSE = 471
        SYMBOL_IDENTITYCONSTRAINT = 472
        SYMBOL_IFELSESTM = 473
        SYMBOL_IFEXISTS = 474
        SYMBOL_IFNOTEXISTS = 475
        SYMBOL_IFNOTEXISTSORREPLACE = 476
        SYMBOL_IIFFUNCTION = 477
        SYMBOL_INCLUDEINDEXCOLUMNS = 478
        SYMBOL_INCLUSIVE2 = 479
        SYMBOL_INDEXLIST = 480
        SYMBOL_INDEXNAME = 481
        SYMBOL_INICIO = 482
        SYMBOL_INITIALIZATION2 = 483
        SYMBOL_INSERTANSISTM = 484
        SYMBOL_INSERTIFNEWSTM = 485
        SYMBOL_INSERTOVERWRITESTM = 486
        SYMBOL_INSERTRAWSTM = 487
        SYMBOL_INSERTVALUES = 488
        SYMBOL_INTEGERVALUE = 489
        SYMBOL_INTO2 = 490
        SYMBOL_JOIN2 = 491
        SYMBOL_JOINLIST = 492
        SYMBOL_KEY2 = 493
        SYMBOL_KEYCOLUMNS = 494
        SYMBOL_KILLSTM = 495
        SYMBOL_LATERAL2 = 496
        SYMBOL_LIST2 = 497
        SYMBOL_LISTVALUE = 498
        SYMBOL_LITERAL = 499
        SYMBOL_LITERALLIST = 500
        SYMBOL_LOGGER2 = 501
        SYMBOL_LOGGERCLAUSE = 502
        SYMBOL_LOGGERCLAUSELIST = 503
        SYMBOL_LOGGERNAME = 504
        SYMBOL_LOGIN2 = 505
        SYMBOL_MATERIALIZE2 = 506
        SYMBOL_MATERIALIZEINTO = 507
        SYMBOL_MERGEANSISTM = 508
        SYMBOL_MERGESTM = 509
        SYMBOL_MERGETYPE = 510
        SYMBOL_MULTEXPRESSION = 511
        SYMBOL_MULTEXPRESSIONADVANCED = 512
        SYMBOL_NEGATIVELITERAL = 513
        SYMBOL_NOALTER = 514
        SYMBOL_NOAUDIT = 515
        SYMBOL_NOBK = 516
        SYMBOL_NOGROUP = 517
        SYMBOL_NOMERGE = 518
        SYMBOL_NOT2 = 519
        SYMBOL_NULLNOTNULL = 520
        SYMBOL_OBJECT2 = 521
        SYMBOL_OBJECTTYPE = 522
        SYMBOL_ON2 = 523
        SYMBOL_ONDELETE = 524
        SYMBOL_ONDELETEOPTION = 525
        SYMBOL_ONOFF = 526
        SYMBOL_ONLY2 = 527
        SYMBOL_OPTION2 = 528
        SYMBOL_OPTIONNAME = 529
        SYMBOL_OPTIONALADD = 530
        SYMBOL_OPTIONALADDITIONALLIMIT = 531
        SYMBOL_OPTIONALADDITIONALLIMITADVANCED = 532
        SYMBOL_OPTIONALASSIGMENTLIST = 533
        SYMBOL_OPTIONALBY = 534
        SYMBOL_OPTIONALCATCH = 535
        SYMBOL_OPTIONALCOLLATION = 536
        SYMBOL_OPTIONALCOLUMNNAME = 537
        SYMBOL_OPTIONALCOLUMNNAMELIST = 538
        SYMBOL_OPTIONALCOMMA = 539
        SYMBOL_OPTIONALCONSTRAINTLIST = 540
        SYMBOL_OPTIONALCONSTRAINTNAME = 541
        SYMBOL_OPTIONALDATABASENAME = 542
        SYMBOL_OPTIONALFOREIGNKEY = 543
        SYMBOL_OPTIONALFROM = 544
        SYMBOL_OPTIONALIDENTITY = 545
        SYMBOL_OPTIONALINDEXLIST = 546
        SYMBOL_OPTIONALINDEXNAME = 547
        SYMBOL_OPTIONALJOINKEYWORD = 548
        SYMBOL_OPTIONALKEY = 549
        SYMBOL_OPTIONALON = 550
        SYMBOL_OPTIONALORDERBY = 551
        SYMBOL_OPTIONALOVER = 552
        SYMBOL_OPTIONALPARAMETERLIST = 553
        SYMBOL_OPTIONALPARTITION = 554
        SYMBOL_OPTIONALPROCEDURENAME = 555
        SYMBOL_OPTIONALRETURNS = 556
        SYMBOL_OPTIONALTABLEALIASNAME = 557
        SYMBOL_OPTIONALTYPE = 558
        SYMBOL_OPTIONALTYPELIST = 559
        SYMBOL_ORALTERORREPLACE = 560
        SYMBOL_ORORELSE = 561
        SYMBOL_ORREPLACE = 562
        SYMBOL_ORDERBY = 563
        SYMBOL_ORDERITEM = 564
        SYMBOL_ORDERLIST = 565
        SYMBOL_OUTER2 = 566
        SYMBOL_OUTPUT2 = 567
        SYMBOL_OVER2 = 568
        SYMBOL_OVERDEFINITION = 569
        SYMBOL_PARAMETER = 570
        ''' <summary>
        ''' The same underscore distinction applies here. SYMBOL_PARAMETER_LIST at 196 differs from
        ''' this member at 571, and SYMBOL_OBJECT_TYPE at 183 differs from SYMBOL_OBJECTTYPE at 522.
        ''' </summary>
        SYMBOL_PARAMETERLIST = 571
        SYMBOL_PARAMETEROPTION = 572
        SYMBOL_PARAMETEROPTIONLIST = 573
        SYMBOL_PARTIALINDEX = 574
        SYMBOL_PARTITION2 = 575
        SYMBOL_PARTITIONLIST = 576
        SYMBOL_PARTITIONWORD = 577
        SYMBOL_PERCENT3 = 578
        SYMBOL_PREDICATE = 579
        SYMBOL_PREDICATEADVANCED = 580
        SYMBOL_PREDICATECONCAT = 581
        SYMBOL_PREDICATELISTADVANCED = 582
        SYMBOL_PRINTSTM = 583
        SYMBOL_PROCEDURE2 = 584
        SYMBOL_PROCEDUREBODY = 585
        SYMBOL_PROCEDUREFINALIZIZATION = 586
        SYMBOL_PROCEDUREINIT = 587
        SYMBOL_PROCEDURENAME = 588
        SYMBOL_PROCEDUREPARAMS = 589
        SYMBOL_PROGRAMA = 590
        SYMBOL_PROPERTYASSIGMENT = 591
        SYMBOL_PROPERTYASSIGMENTLIST = 592
        SYMBOL_PROPERTYNAME = 593
        SYMBOL_PROPERTYVALUE = 594
        SYMBOL_QUALIFYCLAUSE = 595
        SYMBOL_QUERY = 596
        SYMBOL_RAISESTM = 597
        SYMBOL_REFERENCEDCOLUMNS = 598
        SYMBOL_REMOTE2 = 599
        SYMBOL_RESERVEDTYPES = 600
        SYMBOL_RESERVEDWORD = 601
        SYMBOL_RESTRICTION = 602
        SYMBOL_RESULTSET = 603
        SYMBOL_RETURNSTM = 604
        SYMBOL_ROLE2 = 605
        SYMBOL_ROLLBACKSTM = 606
        SYMBOL_ROW2 = 607
        SYMBOL_ROWLIST = 608
        SYMBOL_ROWN = 609
        SYMBOL_ROWS2 = 610
        SYMBOL_RUN2 = 611
        SYMBOL_SCHEMANAME = 612
        SYMBOL_SELECTDYNAMIC2 = 613
        SYMBOL_SELECTFILE = 614
        SYMBOL_SELECTINTEGERS = 615
        SYMBOL_SELECTSTM = 616
        SYMBOL_SEPARATOR2 = 617
        SYMBOL_SETSTM = 618
        SYMBOL_SIMPLECOLUMN = 619
        SYMBOL_SIMPLECOLUMNLIST = 620
        SYMBOL_SIMPLECOLUMNPROPERTIES = 621
        SYMBOL_SKIPN = 622
        SYMBOL_SOLOIFSTM = 623
        SYMBOL_SORTTYPE = 624
        SYMBOL_SOURCE = 625
        SYMBOL_SPECIALFUNCTION = 626
        SYMBOL_SPECIALFUNCTIONNAME = 627
        SYMBOL_SPECIALVALUE = 628
        ''' <summary>
        ''' Codes 629 and 630 are adjacent and their names differ only by a trailing S. Confusing
        ''' them compiles without warning and tests the other symbol.
        ''' </summary>
        SYMBOL_SQLSTM = 629
        SYMBOL_SQLSTMS = 630
        SYMBOL_START2 = 631
        SYMBOL_STARTTRANSACTIONSTM = 632
        SYMBOL_STATEMENTFINALIZIZATION = 633
        SYMBOL_STATEMENTINIT = 634
        SYMBOL_STRINGLIST = 635
        SYMBOL_STRING_AGG2 = 636
        SYMBOL_STRINGVALUE = 637
        SYMBOL_STYLE = 638
        SYMBOL_SUBQUERY = 639
        SYMBOL_TABLEALIAS = 640
        SYMBOL_TABLEALIASNAME = 641
        SYMBOL_TABLEALTERATION = 642
        SYMBOL_TABLEASALIAS = 643
        SYMBOL_TABLECOLUMNS = 644
        SYMBOL_TABLECONSTRAINT = 645
        SYMBOL_TABLECONSTRAINTDEFINITION = 646
        SYMBOL_TABLEFILTER = 647
        SYMBOL_TABLENAME = 648
        SYMBOL_TABLENAMEASALIAS = 649
        SYMBOL_TABLENAMELIST = 650
        SYMBOL_TAG = 651
        SYMBOL_TAGGEDSQLSTM = 652
        SYMBOL_TDFUNCTIONNAME = 653
        SYMBOL_TERMINATION = 654
        SYMBOL_TEXTLITERALVALUE = 655
        SYMBOL_THAT2 = 656
        SYMBOL_THATSUBQUERY = 657
        SYMBOL_THROWARGUMENT = 658
        SYMBOL_THROWSTM = 659
        SYMBOL_TOP2 = 660
        SYMBOL_TOPARGUMENT = 661
        SYMBOL_TOPN = 662
        SYMBOL_TOPOVER = 663
        SYMBOL_TRANSACTION2 = 664
        SYMBOL_TRUNCATESTM = 665
        SYMBOL_TRY2 = 666
        SYMBOL_TYPE = 667
        SYMBOL_TYPELIST = 668
        SYMBOL_TYPENAME = 669
        SYMBOL_UNARYEXP = 670
        SYMBOL_UNARYEXPADVANCED = 671
        SYMBOL_UNION2 = 672
        SYMBOL_UNIONSTM = 673
        SYMBOL_UNIQUE2 = 674
        SYMBOL_UNIQUECONSTRAINT = 675
        SYMBOL_UNIQUETYPE = 676
        SYMBOL_UPDATESETSTM = 677
        SYMBOL_UPDATESTATISTICSSTM = 678
        SYMBOL_UPDATESTM = 679
        SYMBOL_USEDATABASESTM = 680
        SYMBOL_USERLOGIN = 681
        SYMBOL_USERNAME = 682
        SYMBOL_USINGDEFINITION = 683
        SYMBOL_USINGOPTION = 684
        SYMBOL_VALUE2 = 685
        SYMBOL_VARIABLEASSIGNMENT = 686
        SYMBOL_VARIABLEASSIGNMENTLIST = 687
        SYMBOL_VARIABLEDECLARATION = 688
        SYMBOL_VARIABLEDECLARATIONLIST = 689
        SYMBOL_VARIABLENAME = 690
        SYMBOL_VIEW2 = 691
        SYMBOL_VIEWCONTENT = 692
        SYMBOL_VIEWNAME = 693
        SYMBOL_WAITMODE = 694
        SYMBOL_WHENMATCHED2 = 695
        SYMBOL_WHENMATCHEDAND = 696
        SYMBOL_WHENNOTMATCHED = 697
        SYMBOL_WHENNOTMATCHEDBYSOURCE2 = 698
        SYMBOL_WHENNOTMATCHEDBYSOURCEACTION = 699
        SYMBOL_WHENPREDICATE = 700
        SYMBOL_WHERECLAUSE = 701
        SYMBOL_WHILESTM = 702
        SYMBOL_WINDOWARGUMENT = 703
        SYMBOL_WITHCHECKORNOCHECK = 704
        SYMBOL_WITHCOLUMNNAMES = 705
        SYMBOL_WITHITEM = 706
        SYMBOL_WITHLIST = 707
        SYMBOL_WITHOPTIONS = 708
        SYMBOL_WITHOPTIONSOPTIONAL = 709
        SYMBOL_WITHSTM = 710
        SYMBOL_WITHINGROUP = 711
        SYMBOL_WITHOUTLOGGER = 712
        SYMBOL_WORKFLOW2 = 713
        SYMBOL_WORKFLOWELEMENT = 714
        SYMBOL_WORKFLOWEXECPARAMS = 715
        SYMBOL_WORKFLOWITEM = 716
        SYMBOL_WORKFLOWITEMLIST = 717
        SYMBOL_WORKFLOWNAME = 718
        ''' <summary>
        ''' This is the last and highest member, so 719 is the top of the range and the enumeration
        ''' has 720 members. A member added without reusing a code would take 720.
        ''' </summary>
        SYMBOL_WORKFLOWTYPE = 719
    End Enum

End Class

''' <summary>
''' This Identifier subclass only fixes the kind to IdentifierType.Database. It declares no fields
''' or methods of its own, so all other behaviour comes from Identifier.
''' </summary>
Friend Class DbName
    Inherits Identifier

    ''' <summary>
    ''' Passes the name to the Identifier constructor unchanged, together with the fixed Database
    ''' kind. It does no checking of its own, so how a missing or empty name is handled is left to
    ''' Identifier. Since this is the only constructor, every DbName carries the Database kind: New
    ''' DbName(x) builds its base part just as Identifier would from IdentifierType.Database and x.
    ''' </summary>
    Public Sub New(nombre As String)
        MyBase.New(IdentifierType.Database, nombre)
    End Sub

End Class
