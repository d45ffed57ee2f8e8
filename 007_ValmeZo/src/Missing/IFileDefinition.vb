Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IFileDefinition
    Property Guid As String
    Property FileName As String
    Property Location As FileLocation
    ReadOnly Property PathName As String
    ReadOnly Property FullPath As String
    ReadOnly Property NameWithoutOrderString As String
    ReadOnly Property IsReadOnly As Boolean
    ReadOnly Property AllowDelete As Boolean
    Sub Delete()
End Interface
