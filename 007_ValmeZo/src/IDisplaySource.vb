' Runs a display's query with predicate strings and an engine context, returning a DataTable.
Imports System.Xml.Serialization
Imports Sydadex.Sql

Public Interface IDisplaySource

    Property Guid As String
    Property Appearance As DisplayAppearance

    Function ExecuteQuery(predicatesRenreVo As IEnumerable(Of String), engine As EngineContext) As DataTable

End Interface
