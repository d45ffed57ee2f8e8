' Base for engine actions that expose the data tables and info actions they produce as observable
' collections.
Imports System.Collections.ObjectModel
Imports Sydadex.Sql

Public MustInherit Class SydadexEtlCodeActionBase
    Inherits EngineAction

    Public MustOverride ReadOnly Property Tables As ObservableCollection(Of DataTable)
    Public MustOverride ReadOnly Property InfoActions As ObservableCollection(Of ExecuteInfoAction)

End Class
