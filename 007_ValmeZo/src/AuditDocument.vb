' Row recording one event on a dashboard. It holds session, document and catalog details, the
' current time, and one row per distinct business item used.
Imports System.Collections.Generic
Imports Sydadex.Sql
Imports System.Linq

<NonTranslatableDescription("audit.Documents")>
Public Class AuditDocument
    Implements ITableRow

    <Sql.PrimaryKey>
    Public Property Guid As String
    Public Property SessionGuid As String
    Public Property DocumentGuid As String
    Public Property DocumentName As String
    Public Property DocumentLocation As String
    Public Property [Date] As Date
    Public Property [Event] As String
    Public Property CatalogName As String
    Public Property CatalogGuid As String
    Public Property CatalogLocation As String
    Public Property BusinessItems As IEnumerable(Of AuditBusinessItem)

    Public Sub New()

    End Sub

    Public Sub New(session As AuditSession, document As Dashboard, documentLocation As FileLocation, [event] As String)
        SessionGuid = session.SessionGuid
        DocumentGuid = document.Guid
        DocumentName = document.Name
        Me.DocumentLocation = documentLocation?.Localizator
        Me.Date = Date.Now
        Me.Event = [event]
        ' CType throws if the catalog definition is not Nothing and is not a ServerFileDefinition;
        ' a Nothing definition gives a Nothing name.
        CatalogName = CType(document.CatalogDefinition, ServerFileDefinition)?.Name
        CatalogGuid = document.CatalogGuid
        CatalogLocation = document.CatalogDefinition?.Location?.Localizator
        Dim bis = document.UsedBusinessItems.ToList
        ' The Select is lazy, so each enumeration of BusinessItems builds new rows; for example,
        ' items {A, A, B} give two rows counting 2 and 1.
        BusinessItems = bis.Distinct.Select(Function(bi) New AuditBusinessItem(bi, bis, Me))
    End Sub
End Class
