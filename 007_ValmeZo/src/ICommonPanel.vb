' Panel contract: identifier, name and its sheet, which is marked NoSerialize.
Imports Sydadex.Sql

Public Interface ICommonPanel
Property Guid As String
Property Name() As String
<NoSerialize>
  Property Sheet() As ICommonSheet
End Interface
