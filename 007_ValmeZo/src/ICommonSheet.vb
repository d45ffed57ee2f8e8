' Sheet contract: identifier and name, plus its report and panels, marked NoSerialize.
Imports System.Collections.Generic
Imports Sydadex.Sql

Public Interface ICommonSheet
 Property Guid As string
  Property Name() As String
  <NoSerialize>
  Property Report() As ICommonReport
  <NoSerialize>
  Property Panels() As IEnumerable(Of ICommonPanel)
End Interface
