Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IQueryReportDefinition
    Property Guid As String
    Property InvariantAddress As IFileLocation
    Property FileName As String
    Property Name As String
    ReadOnly Property NameWithoutOrderString As String
    ReadOnly Property RelativePath As String
    Property Path As IEnumerable(Of String)
End Interface
