Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IQueryReportDefinition
    Inherits IServerFile ' Guid, InvariantAddress, FileName, Name, Path (SoftRelativePath reads them)
    ReadOnly Property NameWithoutOrderString As String
    ReadOnly Property RelativePath As String
End Interface
