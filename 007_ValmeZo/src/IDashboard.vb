' A report dashboard: a documentable tree container that holds reports and parameters. It is tied
' to a catalog by GUID, with a connection mode and a custom data source, plus display, data-input
' and query-limit options. Several properties declare their defaults next to
' DontSerializeDefaultValue, so each default value is stated in one place.
Option Strict On

Imports ValmeZo.Language
Imports Sydadex.Sql

<SDL("REPORT")>
<SerializationPriority(SerializationPriorities.Dashboard)>
Public Interface IDashboard
    Inherits IDocumentableTreeItemContainer

    Property Guid As String
    <SerializeEncryptedAttrribute()>
    Property EncryptionPassword As String
    <NoSerialize>
    Property Name As String
    Property IsReadOnly As Boolean
    Property CatalogGuid As String
    Property Reports As IEnumerable(Of IReportBase)
    Property Parameters As IEnumerable(Of Parameter)
    Property ConnectionMode As ConnectionMode
    Property CustomConnection As IDataSource
    Property ShowCatalog As Boolean
    <DontSerializeDefaultValue, DefaultValue(False)>
    Property AllowGrainExpansion As Boolean
    Property ShowSheetsInReportExplorer As Boolean
    <DontSerializeDefaultValue, DefaultValue(False)>
    Property ShowFiltersAsButtons As Boolean
    Property FontProperties As IFontProperties
    Property AllowDataInput As Boolean
    Property DefaultChartPalete As ChartPalette
    Property Documentation As String

    ''' <summary>
    ''' Defaults to True, unlike the other flags here, which declare False.
    ''' </summary>
    <DefaultValue(True), DontSerializeDefaultValue>
    Property ExecuteQueriesAutomatically As Boolean

    <DontSerializeDefaultValue>
    Property CustomActions As IEnumerable(Of CustomDashboardAction)

    <DontSerializeDefaultValue, DefaultValue(60)>
    Property Timeout As Integer

    ''' <summary>
    ''' Nullable, with 100000 as the declared default, while Timeout above declares 60.
    ''' </summary>
    <DontSerializeDefaultValue, DefaultValue(100000)>
    Property MaxRows As Integer?

End Interface
