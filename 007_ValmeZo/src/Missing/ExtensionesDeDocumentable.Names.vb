Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

' In its own namespace (imported project-wide by ValmeZo.vbproj): at namespace ValmeZo, the module functions Name/Guid
' would hide System.Guid for every file of (or importing) ValmeZo.
Namespace Documentables

''' <summary>
''' The name and guid of a documented thing (business item, catalog, report, dashboard, sheet), as
''' the documentation pages and links write them.
''' </summary>
Public Module ExtensionesDeDocumentableNames

    <Extension()>
    Public Function Name(doc As IDocumentable) As String
        If TypeOf doc Is IBusinessItem Then Return CType(doc, IBusinessItem).Name
        If TypeOf doc Is ICatalog Then Return CType(doc, ICatalog).Name
        If TypeOf doc Is IReportBase Then Return CType(doc, IReportBase).Name
        If TypeOf doc Is IDashboard Then Return CType(doc, IDashboard).Name
        If TypeOf doc Is Sheet Then Return CType(doc, Sheet).Name
        Return doc?.ToString
    End Function

    <Extension()>
    Public Function Guid(doc As IDocumentable) As String
        If TypeOf doc Is IBusinessItem Then Return CType(doc, IBusinessItem).Guid
        If TypeOf doc Is ICatalog Then Return CType(doc, ICatalog).Guid
        If TypeOf doc Is IReportBase Then Return CType(doc, IReportBase).Guid
        If TypeOf doc Is IDashboard Then Return CType(doc, IDashboard).Guid
        If TypeOf doc Is Sheet Then Return CType(doc, Sheet).Guid
        Return Nothing
    End Function

End Module

End Namespace
