' Row for a business item used by an audited document. It is keyed to the document's Guid and
' holds the item's identity, name, path and occurrence count.
Imports System.Collections.Generic
Imports Sydadex.Sql
Imports System.Linq

<NonTranslatableDescription("audit.BusinessItems")>
Public Class AuditBusinessItem
    Implements ITableRow

    <Sql.PrimaryKey>
    Public Property Guid As String
    Public Property DocumentAuditGuid As String
    Public Property BusinessItemGuid As String

    Public Property BusinessItemName As String
    Public Property BusinessItemPath As String
    Public Property Count As Integer

    Public Sub New()

    End Sub

    Public Sub New(bi As IBusinessItem, allBusinessItems As IEnumerable(Of IBusinessItem), doc As AuditDocument)
        DocumentAuditGuid = doc.Guid
        BusinessItemGuid = bi.Guid
        BusinessItemName = bi.Name
        BusinessItemPath = bi.ItemPath
        ' Counts by reference (Is): one instance listed three times gives 3, and an equal but
        ' separate instance is not counted.
        Count = allBusinessItems.Where(Function(item) item Is bi).Count
    End Sub
End Class
