' Report contract: a name, plus sheets and a dashboard, both marked NoSerialize.
Imports Sydadex.Sql
Imports System.Collections.Generic

Public Interface ICommonReport
  Property Name() As String
  <NoSerialize>
  Property CommonSheets() As IEnumerable(Of ICommonSheet)
  <NoSerialize>
  Property Dashboard() As ICommonDashboard
End Interface
