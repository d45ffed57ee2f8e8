' Declares the names of the built-in views and, inside the CronoViews namespace, one enum per view
' listing its column names. A ProcedureType enum carries a display description. None of these
' enums set explicit values, so members are numbered from 0 in declaration order. Inserting or
' reordering a member therefore changes the integer of every member after it.
Imports System.ComponentModel

''' <summary>
''' EmojisCronoView is tagged with CronoViewName.Emojis through its Name attribute. Counting from
''' CronoViews = 0, Emojis is 29, so a new member placed above it shifts that value.
''' </summary>
Public Enum CronoViewName As Integer
    CronoViews
    Dates
    Schemas
    Databases
    Tables
    TablesInfo
    Columns
    AnsiColumns
    Procedures
    Routines
    Parameters
    Constraints
    ConstraintsColumns
    Indexes
    AnsiForeignKeys
    ForeignKeys
    IndexColumns
    Weeks
    Countries
    SpanishRegions
    SpanishProvinces
    SpanishCities
    Months
    CronoFunctions
    Functions
    Keywords
    SqlFunctions
    UnicodeTable
    UnicodeChars
    Emojis
    Procedure_Extended_Properties
    Table_Extended_Properties
    Column_Extended_Properties
    Database_Extended_Properties
    TimeZones
    Active_Directory_Users
    Active_Directory_Groups
    Active_Directory_My_Groups
    Active_Directory_Groups_Of
    LogTable
    Logs
    UsersTable
    UserGroupsTable
    MembershipsTable
    Users
    UserGroups
    Memberships
    Transactions
    Blocking
    WaitStats
    TableSizes
End Enum

Namespace CronoViews
''' <summary>
''' The three-part name columns (DatabaseName, SchemaName) come first here and in most of the enums
''' below.
''' </summary>
Public Enum Schemas
    DatabaseName
    SchemaName
    SchemaOwner
    CharacterSet
    ViewsCount
    TablesCount
    FunctionsCount
    ProceduresCount
    ObjectsCount
End Enum

Public Enum Databases
    DatabaseName
    CreationDate
    CompatibilityLevel
    CollationName
    UserAccess
    IsReadOnly
    IsAutoShrink
    State
    RecoveryModel
    Containment
    IsSystemDatabase
End Enum

''' <summary>
''' LoadType and LastExecutedDate also appear in TablesInfo, where their positions differ: 10 and 11
''' there, against 6 and 11 here.
''' </summary>
Public Enum Procedures
    DataBaseName
    SchemaName
    ProcedureName
    ProcedureType
    LastAltered
    Hash
    LoadType
    SchemaTableName
    TableName
    CronoVersion
    UserName
    LastExecutedDate
End Enum

''' <summary>
''' Member names follow lower-case underscore spelling, unlike the PascalCase enums elsewhere in
''' this namespace; the spelling is kept exactly as written.
''' </summary>
Public Enum Transactions
    session_id
    status
    Name
    command
    transaction_id
    is_current_session
    host_name
    program_name
    login_name
    database_name
    started_at
    open_seconds
    transaction_state
    transaction_state_desc
    transaction_type
    transaction_type_desc
    log_kb_used
    log_records
    session_status
    request_start_time
    elapsed_seconds
    wait_type
    wait_seconds
    blocking_session_id
    percent_complete
    estimated_remaining_seconds
    reads
    writes
    logical_reads
    row_count
    start_offset
    statement_length
    current_statement
    full_batch
End Enum

Public Enum Blocking
    blocker_session_id
    blocker_login
    blocker_host
    blocker_program
    blocker_status
    blocker_sql
    blocked_session_id
    blocked_login
    blocked_host
    database_name
    wait_type
    wait_seconds
    blocked_sql
End Enum

''' <summary>
''' Named wait_stats here, while the view list spells it WaitStats, so code that matches names
''' exactly will not pair the two.
''' </summary>
Public Enum wait_stats
    wait_type
    tasks_count
    wait_seconds
    max_wait_seconds
    resource_wait_seconds
    signal_wait_seconds
    pct_total
End Enum

''' <summary>
''' object_id comes first, so DatabaseName is 1 here, not 0 as in Tables.
''' </summary>
Public Enum TableSizes
    object_id
    DatabaseName
    SchemaName
    TableName
    RowCount
    DiskSpaceKB
    DataSpaceKB
    IndexSpaceKB
    UnusedSpaceKB
End Enum

Public Enum Routines
    DatabaseName
    SchemaName
    RoutineName
    RoutineType
    RoutineDefinition
    LastAltered
End Enum

Public Enum Parameters
    DatabaseName
    SchemaName
    RoutineName
    Position
    ParameterMode
    ParameterName
    DataType
    MaxLength
    NumericPrecision
    NumericScale
    DatetimePrecision
End Enum

Public Enum Tables
    DatabaseName
    SchemaName
    TableName
    TableType
    PrimaryKeyConstraintName
End Enum

''' <summary>
''' Starts with the same three name columns as Tables but drops TableType, so
''' PrimaryKeyConstraintName is 3 here and 4 in Tables.
''' </summary>
Public Enum TablesInfo
    DatabaseName
    SchemaName
    TableName
    PrimaryKeyConstraintName
    RowCount
    DiskSpaceKB
    CreationDate
    ModifiedDate
    SchemaProcedureName
    ProcedureName
    LoadType
    LastExecutedDate
    ProcedureLastAltered
    BulkDate
End Enum

Public Enum Columns
    DatabaseName
    SchemaName
    TableName
    ColumnName
    IsPk
    Position
    DefaultConstraintName
    ColumnDefault
    IsNullable
    DataType
    MaxLength
    NumericPrecision
    NumericScale
    DatetimePrecision
    CollationName
    IsIdentity
    IsComputed
End Enum

''' <summary>
''' The same as Columns minus DefaultConstraintName, IsIdentity and IsComputed. Members after
''' Position therefore shift, for example ColumnDefault is 7 in Columns and 6 here.
''' </summary>
Public Enum AnsiColumns
    DatabaseName
    SchemaName
    TableName
    ColumnName
    IsPk
    Position
    ColumnDefault
    IsNullable
    DataType
    MaxLength
    NumericPrecision
    NumericScale
    DatetimePrecision
    CollationName
End Enum

Public Enum Constraints
    DatabaseName
    SchemaName
    ConstraintName
    TableSchemaName
    TableName
    ConstraintType
    IsDeferrable
    InitiallyDeferred
    ColumnCount
    ColumnName
End Enum

Public Enum ConstraintsColumns
    DatabaseName
    SchemaName
    ConstraintName
    TableSchemaName
    TableName
    ColumnName
    Position
End Enum

Public Enum Indexes
    ObjectId
    IndexId
    IndexName
    IsClustered
    IsUnique
    IsPrimaryKey
    IsDisabled
    SchemaName
    TableName
    ColumnsCount
    ColumnName
    ConstraintName
    RowCount
    IndexSpaceKB
End Enum

''' <summary>
''' Lacks Indexes' IndexId, so IndexName is 1 here and 2 in Indexes; the two enums' values cannot be
''' used interchangeably.
''' </summary>
Public Enum IndexColumns
    ObjectId
    IndexName
    IsClustered
    IsUnique
    IsPrimaryKey
    IsDisabled
    SchemaName
    TableName
    ColumnName
End Enum

Public Enum Weeks
    IsoWeek
    YYYYWW
    IsoWeekYear
    IsoWeekNumber
    IsoWeekNumberCode
    Monday
    Tuesday
    Wednesday
    Thursday
    Friday
    Saturday
    Sunday
End Enum

''' <summary>
''' Like functions below, this holds a single expr1 member, whose value is 0.
''' </summary>
Public Enum data_types
    expr1
End Enum

Public Enum functions
    expr1
End Enum

Public Enum ForeignKeys
    SchemaName
    ForeignKeyName
    UpdateRule
    DeleteRule
    TableSchemaName
    TableName
    ColumnName
    IsNullable
    DataType
    OrdinalPosition
    ReferencedPrimaryKeyName
    ReferencedSchemaName
    ReferencedTableName
    ReferencedColumnName
    ReferencedOrdinalPosition
    IsDisabled
End Enum

''' <summary>
''' Identical to ForeignKeys minus the trailing IsDisabled, so the first fifteen members share the
''' values 0 to 14 in both.
''' </summary>
Public Enum AnsiForeignKeys
    SchemaName
    ForeignKeyName
    UpdateRule
    DeleteRule
    TableSchemaName
    TableName
    ColumnName
    IsNullable
    DataType
    OrdinalPosition
    ReferencedPrimaryKeyName
    ReferencedSchemaName
    ReferencedTableName
    ReferencedColumnName
    ReferencedOrdinalPosition
End Enum

Public Enum procedure_extended_properties
    SchemaName
    ProcedureName
    ExtendedPropertyName
    ExtendedPropertyValue
End Enum

Public Enum table_extended_properties
    SchemaName
    TableName
    ExtendedPropertyName
    ExtendedPropertyValue
End Enum

Public Enum column_extended_properties
    SchemaName
    TableName
    ColumnName
    ExtendedPropertyName
    ExtendedPropertyValue
End Enum

Public Enum database_extended_properties
    DatabaseName
    ExtendedPropertyName
    ExtendedPropertyValue
End Enum
End Namespace

''' <summary>
''' Normal is 0 and Main is 1. Main's "MAIN" text is readable through System.ComponentModel's
''' DescriptionAttribute, which comes from the import at the top.
''' </summary>
Public Enum ProcedureType As Integer
    Normal
    <Description("MAIN")> Main
End Enum
