' Enumerations shared by the SQL layer: access levels, ETL load kinds, join, constraint and create
' keywords, filter kinds, window frame bounds, identifier kinds and a few smaller sets. Several
' enums carry a Description attribute on each member, holding either a SQL keyword phrase or a
' display label for that member. Many enums also add alias members that reuse an earlier member's
' value. An alias and its original compare equal, so a stored value cannot show which name was
' used, and turning such a value into text may give either name.
Imports System.ComponentModel

Public Enum AccessType As Integer
    Undefined = 0
    ReadWrite = 1
    Read = 2
    Deny = 3
    ' Names ValmeZo gives: ReadOnly is Read; Calculated, access worked out from the user's groups.
    [ReadOnly] = Read
    ''' <summary>
    ''' Calculated takes the next free number, 4, after Deny (3).
    ''' </summary>
    Calculated = 4
End Enum

Public Enum AddStrategyType As Integer
    <Description("ADD COLUMNS")>
    AddColumns = 0
    <Description("ADD BUSINESS KEY")>
    AddBusinessKey = 1
    <Description("ADD CREATE TABLE")>
    AddCreateTable = 2
End Enum

Public Enum BundleType As Integer
    Auto = 0
    None = 1
    Remove = 2
    [Function] = 3
    Calculate = 4
    ' ValmeZo's names for the kinds above, and its own.
    NotSet = Auto
    CalculateForEachGroup = Calculate
    AggregationFunction = [Function]
    AggregateWithoutExpansion = [Function]
    ShowOnlyOnceForEachGroup = None
    Hide = Remove
    UnselectedByGrouping = Remove
    FullDimension = Auto
    Bundle = 5
    VisibleTechnicalColumn = 6
End Enum

Public Enum ClusteredType As Integer
    <Description("")>
    None = 0
    <Description("CLUSTERED")>
    Clustered = 1
    <Description("NONCLUSTERED")>
    NonClustered = 2
End Enum

Friend Enum CodeType As Integer
    RenreVo = 0
    SQL = 1
End Enum

Friend Enum ColumnSourceType As Integer
    Normal = 0
    Calculate = 1
    Computed = 2
End Enum

Public Enum CombineJoinType As Integer
    <Description("FULL JOIN")>
    FullJoin = 0
    <Description("INNER JOIN")>
    InnerJoin = 1
    <Description("LEFT JOIN")>
    LeftJoin = 2
    <Description("UNION ALL")>
    UnionAll = 3
End Enum

Public Enum ConstraintType As Integer
    <Description("CONSTRAINT")>
    Constraint = 0
    <Description("INDEX")>
    Index = 1
End Enum

Public Enum CreateModifiers As Integer
    ''' <summary>
    ''' Numbering starts at 2, so the zero that a new CreateModifiers field holds by default matches
    ''' none of these names.
    ''' </summary>
    None = 2
    <Description("IF EXISTS")>
    IfExists = 3
    <Description("IF NOT EXISTS")>
    IfNotExists = 4
    <Description("OR REPLACE")>
    OrReplace = 5
End Enum

Friend Enum CreateTableType As Integer
    Create = 0
    CreateOrReplace = 1
    CreateOrAlter = 2
    OnlyAlter = 3
End Enum

''' <summary>
''' Each Description holds the customization name with an "Sydadex$" prefix.
''' </summary>
Public Enum CustomizationNames As Integer
    <Description("Sydadex$FileSqlContent")>
    FileSqlContent = 0
    <Description("Sydadex$Assertions")>
    Assertions = 1
    <Description("Sydadex$FileSystem")>
    FileSystem = 2
End Enum

Public Enum EtlType As Integer
    Undefined = 0
    Update = 1
    MergeSoftDelete = 2
    Insert = 3
    InsertAll = 4
    DeleteInsert = 5
    TruncateInsert = 6
    UpdateHistory = 7
    UpdateAll = 8
    UpsertAll = 9
    Delete = 10
    Upsert = 11
    Clone = 12
    ' Kinds the ETL statement classes of the other parts use.
    InsertRaw = 13
    InsertIfNew = 14
    InsertOverwrite = 15
    InsertOnly = 16
    FullInsert = 17
    ' Names ValmeZo gives the kinds above, and its own.
    History = UpdateHistory
    ''' <summary>
    ''' History and Cronologico both equal UpdateHistory (7). Incremental then takes 18, the next
    ''' number after FullInsert (17).
    ''' </summary>
    Cronologico = UpdateHistory
    OnlyNewAndDeleted = MergeSoftDelete
    Incremental = 18
End Enum

Public Enum FilterType As Integer
    None = 0
    <Description("Filtro WHERE: Consulta independiente para cada filtro")>
    WhereFilter = 1
    <Description("Filtro CASE: Minimiza el número de consultas (sin filtro)")>
    CaseFilter = 2
    <Description("Filtro FILTER: Minimiza el número de consultas (con filtro)")>
    FilterFilter = 3
    ' Names ValmeZo gives the filters above, and the kinds of its predicates and panels.
    no = None
    preguntar = WhereFilter
    Where = WhereFilter
    filter = FilterFilter
    caso = CaseFilter
    ''' <summary>
    ''' Select needs brackets because it is a VB keyword. Select, Principal and
    ''' USE_FIRST_TABLE_ALIAS add the values 4 to 6, while Values is an alias of Select.
    ''' </summary>
    [Select] = 4
    Values = [Select]
    Principal = 5
    USE_FIRST_TABLE_ALIAS = 6
End Enum

Friend Enum FrameBoundType As Integer
    ''' <summary>
    ''' Values ascend in the order bounds take in a SQL window frame, from UNBOUNDED PRECEDING up to
    ''' UNBOUNDED FOLLOWING.
    ''' </summary>
    UnboundedPreceding = 0
    Preceding = 1
    CurrentRow = 2
    Following = 3
    UnboundedFollowing = 4
End Enum

Friend Enum FrameType As Integer
    Rows = 0
    Range = 1
    PreviousRows = 2
    AllRows = 3
    NextRow = 4
    PreviousRow = 5
End Enum

Public Enum GeographyType As Integer
    <Description("Ninguno")>
    None = 0
    <Description("Continente")>
    Continent = 1
    <Description("País")>
    Country = 2
    <Description("Región")>
    Region = 3
    <Description("Provincia")>
    Province = 4
    <Description("Ciudad")>
    City = 5
End Enum

Public Enum IdentifierType As Integer
    None = 0
    Database = 1
    Table = 2
    Index = 3
    View = 4
    Procedure = 5
    [Function] = 6
    Schema = 7
    BulkParameter = 8
    Cte = 9
    Word = 10
    LoggerStrategy = 11
    LoadStrategy = 12
    ExtendedProperty = 13
    ' Members of the 014 copy of this enum, joined here.
    ParameterOption = 14
    User = 15
    ' A table other than the query's own (ValmeZo's statement analysis).
    OtherTable = 16
End Enum

Friend Enum IdentifierTypes As Integer
    ''' <summary>
    ''' Numbered from the column up to the server.
    ''' </summary>
    Column = 0
    Table = 1
    Schema = 2
    Database = 3
    Server = 4
End Enum

Public Enum IffFunctions As Integer
    Iif = 0
    SumIf = 1
    MaxIf = 2
    MinIf = 3
    AvgIf = 4
    CountIf = 5
End Enum

Friend Enum InformationType As Integer
    Tables = 0
    Routines = 1
    Columns = 2
    Statements = 3
End Enum
