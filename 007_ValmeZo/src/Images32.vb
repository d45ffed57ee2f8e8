''' <summary>
''' Large image identifiers with their own member set. Worker, FlagGeneric, SquareGreen,
''' Annotations5 and disk6 exist only here. Values run from Folder at 0, so the flag region spans
''' FlagGeneric at 10 to FlagRussia at 21, and ChartBar follows at 22. Because numbers follow order,
''' a member added anywhere renumbers everything after it and breaks any stored numeric value.
''' </summary>
Public Enum Images32
' ReSharper disable InconsistentNaming

    Folder
    Server
    ServerUnknown
    AmazonS3

    GoogleCloudStorage

    GitHub
    Norteren
    Document
    Worker
    DocumentChart
#Region "FLAGS"
    FlagGeneric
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
#End Region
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

    SquareBlue
    SquareGreen
    SquareRed
    Database
#Region "DataSources"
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
#End Region

    Annotations5
    disk6

' ReSharper restore InconsistentNaming
End Enum
