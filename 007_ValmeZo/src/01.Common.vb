' Declares the shared enumerations the program uses: authentication and credential modes,
' aggregations, alignment, API data kinds and search operators, SQL statement heads, chart types
' and palettes, execution states, product and architecture names, and custom SQL function
' patterns. Members carry display data through attributes: a Literals key, a fixed text, images in
' two sizes, or a format pattern. Several enums add alias members that reuse an earlier value, so
' one stored Integer can go by more than one name. Values are implicit and sequential, so
' inserting or reordering members shifts every later value already stored as an Integer.
Imports ValmeZo.Language
Imports Sydadex.Sql
''' <summary>
''' Implicit values run from None=0 to Http=4, and the aliases below add no new values. Parsing
''' "ActiveDirectory" therefore yields 1, and turning 1 back into a name may give Windows or either
''' of its aliases.
''' </summary>
Public Enum SydadexAuthenticationMode As Integer
    None
    Windows
    Sydadex
    Google
    Http
    ''' <summary>
    ''' Names other callers give to the members above: Active Directory is the Windows mode, the
    ''' mixed Google mode is Google, tokens of the Amazon (Cognito) issuer are Sydadex accounts.
    ''' </summary>
    ActiveDirectory = Windows
    Active_Directory = Windows
    Mixed_Google = Google
    Amazon = Sydadex
End Enum
''' <summary>
''' Each member pairs with a Literals key for its shown text, and None=0 is what an unset field
''' holds.
''' </summary>
Public Enum CellDoubleClickAction As Integer
    <Description(GetType(Literals), "DoNothing")> None
    <Description(GetType(Literals), "ShowTheTextInSeparateWindow")> ShowText
    <Description(GetType(Literals), "OpenAsHtml")> OpenHtml
    <Description(GetType(Literals), "OpenAsMarkdown")> OpenMarkdown
    <Description(GetType(Literals), "OpenInTextEditor")> OpenWithTextEditor
End Enum
Public Enum AmazonCredentialsMode As Integer
    IamUser
    AwsProfile
End Enum
''' <summary>
''' Values run from Sum=0 to Varp=9, so Sum is what an unset field holds.
''' </summary>
Public Enum AggregationFunction As Integer
    <Description(GetType(Literals), "Sum")> Sum
    <Description(GetType(Literals), "Average")> Avg
    <Description(GetType(Literals), "Maximum")> Max
    <Description(GetType(Literals), "Minimum")> Min
    <Description(GetType(Literals), "Count")> Count
    <Description(GetType(Literals), "CountOfDifferentValues")> CountDistinct
    <Description(GetType(Literals), "StandardDeviation")> Stdev
    <Description(GetType(Literals), "PopulationStandardDeviation")> Stdevp
    <Description(GetType(Literals), "Variance")> Var
    <Description(GetType(Literals), "PopulationVariance")> Varp
End Enum
''' <summary>
''' Default=0 comes before None=1, so an uninitialized field means Default rather than no
''' aggregation. Sum=2 here differs from AggregationFunction.Sum=0, and Min and Max swap places
''' between the two enums, so a value cannot be cast from one enum to the other.
''' </summary>
Public Enum AggregationTypes As Integer
    <Description(GetType(Literals), "_Default")> [Default]
    <Description(GetType(Literals), "None")> None
    <Description(GetType(Literals), "Sum")> [Sum]
    <Description(GetType(Literals), "Minimum")> Min
    <Description(GetType(Literals), "Maximum")> Max
    <Description(GetType(Literals), "Average")> Avg
    <Description(GetType(Literals), "Count")> Count
End Enum
''' <summary>
''' Auto and its alias NotSpecified share the value 0, so a new Alignment field starts as automatic.
''' </summary>
Public Enum Alignment As Integer
    <Description(GetType(Literals), "Automatic")> Auto
    <Description(GetType(Literals), "Left")> Left
    <Description(GetType(Literals), "Centered")> Center
    <Description(GetType(Literals), "Right")> Right
    ''' <summary>Callers' name of Auto (no alignment specified).</summary>
    NotSpecified = Auto
End Enum
''' <summary>
''' Implicit values run from None=0 to ENTITY_IN_LIST=6, the value that follows Dictionary=5.
''' </summary>
Public Enum ApiDirectoryKind As Integer
    None
    ObjectArray
    [Object]
    Array
    Scalar
    Dictionary
    ''' <summary>An item of a list of entities: typed from its first actual item (LanguageGenerator.GetTypeName).</summary>
    ENTITY_IN_LIST
    ''' <summary>
    ''' Names the API data and language generator give to the kinds above.
    ''' </summary>
    NoDirectory = None
    Entity = [Object]
    EntityArray = ObjectArray
    ScalarArray = Array
    ''' <summary>
    ''' EntityArray, ENTITIES_LIST and REFERENCES_LIST all equal ObjectArray=1, and Entity and
    ''' REFERENCE equal Object=2, so comparing values cannot tell an entity list from a reference
    ''' list.
    ''' </summary>
    ENTITIES_LIST = ObjectArray
    REFERENCE = [Object]
    REFERENCES_LIST = ObjectArray
End Enum
''' <summary>
''' Word operators carry a space on each side, as in " IN ", so their text can sit between two
''' operands as it is. Symbol operators such as "&gt;=" carry no spaces, and None, Isnull and
''' IsNotNull carry no operator text at all.
''' </summary>
Public Enum ApiSearchOperators As Integer
    None
    <NonTranslatableDescription("=")> Eq
    <Description("<>")> Ne
    Isnull
    IsNotNull
    <NonTranslatableDescription(">")> Gt
    <NonTranslatableDescription(">=")> Ge
    <NonTranslatableDescription("<")> Lt
    <NonTranslatableDescription("<=")> Le
    <NonTranslatableDescription(" CONTAINS ")> co
    <NonTranslatableDescription(" STARTS WITH ")> sw
    <NonTranslatableDescription(" ENDS WITH ")> ew
    <NonTranslatableDescription(" IN ")> [in]
End Enum
Public Enum AuthorizationMode As Integer
    None
    AllowAnonymous
    Authenticated
End Enum
''' <summary>
''' The region code is held in the attribute text, not derived from the member name.
''' </summary>
Public Enum AmazonRegions As Integer
    <NonTranslatableDescription("eu-west-1")>
    EUWest1
    <NonTranslatableDescription("eu-west-2")>
    EUWest2
    <NonTranslatableDescription("eu-west-3")>
    EUWest3
End Enum
''' <summary>
''' Each text is the opening of a statement that empties or removes a table, and None=0 has no text.
''' </summary>
Public Enum CleanTableMode As Integer
    None
    <NonTranslatableDescription("DELETE")> Delete
    <NonTranslatableDescription("TRUNCATE")> Truncate
    <NonTranslatableDescription("DROP TABLE IF EXISTS")> Drop
End Enum
''' <summary>
''' Texts are lower-case type names, and PointsXY maps to "xy" rather than to its member name.
''' </summary>
Public Enum ChartSerieType As Integer
    <NonTranslatableDescription("bar")> Bar
    <NonTranslatableDescription("line")> Line
    <NonTranslatableDescription("pie")> Pie
    <NonTranslatableDescription("xy")> PointsXY
End Enum
''' <summary>
''' There is no As clause, but the underlying type is still Integer by language default, and
''' SqlServer=0 is the value of an unset provider.
''' </summary>
Public Enum DataProviderType
    SqlServer
    PostgreSql
    Redshift
    Snowflake
    BigQuery
    DuckDB
    ODBC
    OLEDB
End Enum
Public Enum DocumentServerType As Integer
    Server
    Location
End Enum
Public Enum DocumentServerItemKind As Integer
    Report
    Catalog
End Enum
Public Enum AiProvider As Integer
    Anthropic
    OpenAI
End Enum
''' <summary>
''' Each subtype pairs an Images16 entry with the Images32 entry of the same name.
''' </summary>
Public Enum ChartSerieSubtype As Integer
    <Image(Images16.ChartBar, Images32.ChartBar)> Bar
    <Image(Images16.ChartStackedBar, Images32.ChartStackedBar)> StackedBar
    <Image(Images16.ChartFullStackedBar, Images32.ChartFullStackedBar)> FullStackedBar
    <Image(Images16.ChartHorizontalBar, Images32.ChartHorizontalBar)> HorizontalBar
    <Image(Images16.ChartStackedHorizontalBar, Images32.ChartStackedHorizontalBar)> StackedHorizontalBar
    <Image(Images16.ChartFullStackedHorizontalBar, Images32.ChartFullStackedHorizontalBar)> FullStackedHorizontalBar
    <Image(Images16.ChartLine, Images32.ChartLine)> Line
    <Image(Images16.ChartSpline, Images32.ChartSpline)> Spline
    <Image(Images16.ChartArea, Images32.ChartArea)> Area
    <Image(Images16.ChartSplineArea, Images32.ChartSplineArea)> SplineArea
    <Image(Images16.ChartStackedArea, Images32.ChartStackedArea)> StackedArea
    <Image(Images16.ChartStackedSplineArea, Images32.ChartStackedSplineArea)> StackedSplineArea
    <Image(Images16.ChartFullStackedArea, Images32.ChartFullStackedArea)> FullStackedArea
    <Image(Images16.ChartFullStackedSplineArea, Images32.ChartFullStackedSplineArea)> FullStackedSplineArea
    <Image(Images16.ChartPie, Images32.ChartPie)> Pie
    <Image(Images16.ChartDonut, Images32.ChartDonut)> Donut
    <Image(Images16.ChartPointsXY, Images32.ChartPointsXY)> PointsXY
    <Image(Images16.ChartBubble, Images32.ChartBubble)> Bubble
End Enum
''' <summary>
''' Only Id carries a fixed text ("id"); the other members have no attribute.
''' </summary>
Public Enum CommonAttributeNames As Integer
    <NonTranslatableDescription("id")> Id
    Text
    Value
    Format
    IsTargetForAttributes
    IsSearchable
    BindValue
    BindText
    Type
End Enum
Public Enum ConnectionMode As Integer
    [Default]
    Custom
End Enum
Public Enum ConsoleOptions As Integer
    FullException
    Hi
    Audit
    Project
End Enum
''' <summary>
''' Undefined=0 is the value of a field that was never set.
''' </summary>
Public Enum RenreVoValidationType
    Undefined
    Query
    Expression
    CreateTable
    CreateProcedure
    CreateFunction
    VirtualStatements
    JsonStatements
    Manual
    Sentence
    SqlExpression
    ScriptOrSelect
    Statements
    GetStatements
    Collection
    ColumnsAndParameters
End Enum
Public Enum DisplayType As Integer
    Table
    Chart
    Excel
End Enum
''' <summary>
''' Each input kind carries a Literals key, and None=0 (no data input) is the default.
''' </summary>
Public Enum ColumnDataInputType As Integer
    <Description(GetType(Literals), "WithoutDataInput")> None
    <Description(GetType(Literals), "ManualEntry")> FreeText
    <Description(GetType(Literals), "DropDownSelector")> LovCombobox
    <Description(GetType(Literals), "PopupWindow")> LovWindow
    <Description(GetType(Literals), "CustomPopupWindow")> SqlWindow
End Enum
Public Enum ColumnFormatType As Integer
    Text
    Hyperlink
    Number
    [Date]
    Currency
    Percentage
End Enum
Public Enum BasicFormatTypes As Integer
    [Default]
    TextWithoutFormat
    Hyperlink
    ''' <summary>
    ''' An empty format is the default one (it is not written out).
    ''' </summary>
    Empty = [Default]
End Enum
Public Enum ColumnDifference As Integer
    DataType
    Nullability
    UniqueIndex
    DefaultValue
    ForeignKey
End Enum
Public Enum EtlReportVisualizationMode As Integer
    <Description(GetType(Literals), "OnlyTable")> OnlyTable
    <Description(GetType(Literals), "Bars")> Bars
    <Description(GetType(Literals), "Areas")> Areas
    <Description(GetType(Literals), "Lines")> Lines
    <Description(GetType(Literals), "Gantt")> Gantt
End Enum
''' <summary>
''' Each kind pairs an Images16 square of its own colour with a Literals key.
''' </summary>
Public Enum DrillItemTypes As Integer
    <Image(Images16.SquareBlue)> <Description(GetType(Literals), "Dimensions")> Dimensions
    <Image(Images16.SquareRed)> <Description(GetType(Literals), "Indicators")> Indicators
End Enum
Public Enum DrillMode As Integer
    Start
    DrillDown
    DrillUp
    DrillAcross
End Enum
''' <summary>
''' Default carries Description(Nothing), so it has no palette name of its own. Values continue
''' through the blank-line groups: Chameleon=1, Office2013=10, BlueWarm=11, VioletII=25 and
''' Slipstream=27.
''' </summary>
Public Enum ChartPalette As Integer
    <Description(Nothing)>
    [Default]


    <Description("Chameleon")> Chameleon
    <Description("DX Charts")> DXCharts
    <Description("In a Fog")> InaFog
    <Description("Nature Colors")> NatureColors
    <Description("Northern Lights")> NorthernLights
    <Description("Office")> Office
    <Description("Pastel Kit")> PastelKit
    <Description("Terracotta Pie")> TerracottaPie
    <Description("The Trees")> TheTrees
    <Description("Office 2013")> Office2013


    <Description("Blue Warm")> BlueWarm
    <Description("Blue")> Blue
    <Description("Blue II")> BlueII
    <Description("Blue Green")> BlueGreen
    <Description("Green")> Green
    <Description("Green Yellow")> GreenYellow
    <Description("Yellow")> Yellow
    <Description("Yellow Orange")> YellowOrange
    <Description("Orange")> Orange
    <Description("Orange Red")> OrangeRed
    <Description("Red Orange")> RedOrange
    <Description("Red")> Red
    <Description("Red Violet")> RedViolet
    <Description("Violet")> Violet
    <Description("Violet II")> VioletII


    <Description("Marquee")> Marquee
    <Description("Slipstream")> Slipstream
End Enum
''' <summary>
''' Waiting has only an Images24 image, while the other states carry both sizes. Because Waiting is
''' 0, it is also the status of any NorterenEvent whose Status was never set.
''' </summary>
Public Enum ExecutionStatus As Integer
    <Image(Images24.Clock)>
    Waiting
    <Image(Images16.Loading, Images24.Loading)>
    Executing
    <Image(Images16.Check, Images24.Check)>
    Correct
    <Image(Images16.RedLoading, Images24.RedLoading)>
    Cancelling
    <Image(Images16.Delete, Images24.Delete)>
    [Error]
End Enum
Public Enum CharacterCase As Integer
    Lower
    Upper
    Camel
    UpperFirstLetter
    UpperAllWordsFirstLetter
End Enum
''' <summary>
''' Texts are the openings of table statements, and CreateOrAlterTable=0 is the default.
''' </summary>
Public Enum CreateOrTableTableType As Integer
    <NonTranslatableDescription("CREATE OR ALTER TABLE")> CreateOrAlterTable
    <NonTranslatableDescription("CREATE TABLE IF NOT EXISTS")> CreateIfNotExists
    <NonTranslatableDescription("ALTER TABLE")> AlterTable
    <Description("CREATE OR REPLACE TABLE")> CreateOrReplace
    <Description("CREATE OR REPLACE TABLE IF NOT EXISTS")> CreateIfNeeded
End Enum
''' <summary>
''' Member names are lower case and kept as they stand. Values run from s3=0 to secret=6, and the
''' alias Amazon equals s3=0.
''' </summary>
Public Enum CustomProtocols As Integer
    s3
    github
    zip
    gitlocal
    filestore
    ''' <summary>
    ''' Locations of Norteren projects and of secret files (NorterenFileLocation, SecretFileLocation).
    ''' </summary>
    norteren
    secret
    ''' <summary>
    ''' Amazon locations are the s3 ones.
    ''' </summary>
    Amazon = s3
End Enum
Public Enum AIMessageType As Integer
    Text
    Code
    Html
    ErrorText
End Enum
''' <summary>
''' Undefined comes last at 3, so an unset value reads as Computer=0, not as Undefined.
''' </summary>
Public Enum ActiveDirectoryGroupType As Integer
    Computer
    Group
    OrganizationalUnit
    Undefined
End Enum
Public Enum ChatAuthor As Integer
    System
    User
    Assistant
End Enum
Public Enum ChatContentTypes As Integer
    Text
    [Error]
    Query
End Enum
''' <summary>
''' None=0 has no description, and every other member's text differs from its name, so a lookup by
''' shown text has to go through the attribute.
''' </summary>
Public Enum SydadexProducts As Integer
    None
    <Description("Sydadex ETL")> SydadexETL
    <Description("Sydadex Analysis")> BellaLin
    <Description("Sydadex Viewer")> SydadexViewer
    <Description("Sydadex Metadata")> SydadexMetadata
    <Description("Sydadex Console")> SydadexConsole
    <Description("Sydadex Excel")> QuanoRex
    <Description("Sydadex Reporting")> SydadexReporting
    <Description("Sydadex Administrator")> TalviRia
    <Description("Sydadex Oblavan")> SydadexErp
    <Description("Sydadex Jobs")> TalteTix
    <Description("Sydadex Server")> SydadexServer
    <Description("Norteren")> SydadexNorteren
    <Description("Norteren Desktop")> NorterenDesktop
End Enum
''' <summary>
''' x32=0 is the default and shares its value with the alias x86.
''' </summary>
Public Enum Architectures As Integer
    <NonTranslatableDescription("x32")> x32
    <NonTranslatableDescription("x64")> x64
    <Description("Itanium (Obsolete)")> IA64
    <Description("ARM (Mobile)")> ARM
    ''' <summary>
    ''' Other callers name x32 as x86 (32 bits).
    ''' </summary>
    x86 = x32
End Enum
''' <summary>
''' Patterns take their arguments at {0} and {1}. For divide1000, filling {0} with amount gives
''' "divide(amount,1000)". countdistinct is the only pattern with a second argument.
''' </summary>
Public Enum CustomSqlFunctions As Integer
    <Pattern("count({0})")> count
    <Pattern("countdistinct({0},{1})")> countdistinct
    <Pattern("divide({0},1000)")> divide1000
    <Pattern("divide({0},1000000)")> divide1000000
    <Pattern("year({0})")> year
    <Pattern("month({0})")> month
End Enum
