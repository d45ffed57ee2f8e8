' Declares the contract for a dashboard, which ties together a catalog, a cube, reports, user
' business items and parameters with connection, rendering and execution settings. It extends the
' shared dashboard contract and the documentable tree-item container contract. The attributes on
' the interface and its members steer how implementations are serialized.
Imports ValmeZo
Imports Sydadex.Sql
Imports Sydadex.Sql.Expressions
Imports System.Collections.Generic

<SerializationPriority(SerializationPriorities.High), SDL("REPORT")>
Public Interface IDashboard
    Inherits ICommonDashboard, IDocumentableTreeItemContainer

#Region "Serialized properties"
#Region "Identity"
    <SerializationOrder(0)>
    Property Guid As String
    <NoSerialize>
    Property Name As String
#End Region
    <ObsoleteName("CatalogLocation")>
    Property CatalogDefinition As CatalogDefinition
    Property CatalogGuid As String
    Property Cube As Cube
    Property Reports As IEnumerable(Of IReportBase)
    Property UserBusinessItems As IEnumerable(Of UserBusinessItem)
    Property Parameters As IEnumerable(Of Parameter)
    Property ConnectionMode As ConnectionMode
    Property CustomConnection() As IDataSource
#End Region
#Region "Rendering Properties"
    Property ShowCatalog As Boolean
    Property ShowSheetsInReportExplorer As Boolean
    Property ShowGlobalPredicates As Boolean
    Property FontProperties As IFontProperties

    Property AllowDataInput As Boolean
    Property DefaultChartPalete As ChartPalette
#End Region

#Region "Additional Information"
    Property Documentation As String
#End Region

#Region "Execution"
    ''' <summary>
    ''' The attributes give automatic execution a default of True and mark that default as one not
    ''' written when serialized.
    ''' </summary>
    <DefaultValue(True)>
    <DontSerializeDefaultValue>
    Property ExecuteQueriesAutomatically As Boolean
#End Region

End Interface
