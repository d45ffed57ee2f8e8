Imports Sydadex.Sql

''' <summary>
''' A project file and the statements read from it.
''' </summary>
Public Interface IFile
    ReadOnly Property HasErrors As Boolean
    ReadOnly Property [Error] As String
    ReadOnly Property Instrucciones As IEnumerable(Of IStatement)
    Function EsDeployable() As Boolean
End Interface
