''' <summary>
''' Small image identifiers grouped by theme: folders, catalog items, shapes, storage services,
''' flags, chart kinds, status icons, calendar spans and data sources. Members have no explicit
''' values, so each takes its position from zero, and inserting or moving one shifts every later
''' number. Images32 reuses many of the same names at different numbers; FlagSpain is 40 here but 11
''' there. Languages refers to both enums by member name. Images16 has no FlagGeneric, and
''' Languages.SystemLanguage names only Images32.FlagGeneric.
''' </summary>
Public Enum Images16
' ReSharper disable InconsistentNaming

    Folder
    FolderAdd
    FolderInfo
    FolderWarning
    FolderNew
    FolderForbidden

    Catalog
    BusinessItem
    DimensionDate
    DimensionNumber
    DimensionInfo
    DimensionAddition
    DimensionSubstraction
    DimensionEqual
    DimensionSummary
    DimensionHierarchy

    BallBlueOpacity
    SquareYellow
    SquareBlue
    SquareRed

    Link
    Forbidden

    Server
    ServerUnknown

    AmazonS3
    GoogleCloudStorage
    GitHub
    Norteren
    Information
    Gear
    Branch
    Package
    Document
    DocumentChart
    Flash
    Database
    DatabaseView
    TableSql
    TableSqlSelected
    Calculator

    FlagSpain
    FlagCatalonia
    FlagBasque
    FlagArab
    FlagItaly
    FlagFrance
    FlagPortugal
    FlagEngland
    FlagGermany
    FlagNorway
    FlagRussia

#Region "CHARTS ICONS"

    ChartBar
    ChartStackedBar
    ChartFullStackedBar
    ChartHorizontalBar
    ChartStackedHorizontalBar
    ChartFullStackedHorizontalBar
    ChartLine
    ChartSpline
    ChartArea
    ChartSplineArea
    ChartStackedArea
    ChartStackedSplineArea
    ChartFullStackedArea
    ChartFullStackedSplineArea
    ChartPie
    ChartDonut
    ChartPointsXY
    ChartBubble

#End Region

    Check
    Loading
    RedLoading
    Delete
    Warning
    Youtube
    Vimeo
    Video


    '/////////////////////////////CALENDAR OPTIONS
    Calendar1
    Calendar7
    Calendar31
    Calendar52

    '/////////////////////////////DATA SOURCES
    SqlServer
    Postgresql
    Redshift
    BigQuery
    Snowflake
    Databricks
    MicrosoftFabric
    DuckDb
    Google
    AmazonAws

    Schema
    [Function]
    Report

' ReSharper restore InconsistentNaming
End Enum
