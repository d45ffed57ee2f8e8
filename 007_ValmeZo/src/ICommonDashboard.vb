' Dashboard contract: identifier, read-only flag and reports marked NoSerialize.
Imports System.Collections.Generic
Imports Sydadex.Sql

Public Interface ICommonDashboard
Property Guid As String
  Property IsReadOnly() As Boolean
  <NoSerialize>
  Property CommonReports As IEnumerable(Of ICommonReport)
End Interface
