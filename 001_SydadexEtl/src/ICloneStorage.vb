Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' What the editors ask of a project: its connection, its replacements and the engine that reads
''' and transpiles code with them.
''' </summary>
Public Interface ICloneStorage
    ReadOnly Property SessionDeclarationsStatements As IEnumerable(Of IStatement)
    Event ConnectionChanged As ProjectConnectionChangedEventHandler
    Function ActiveReplacements() As IEnumerable(Of Replacement)
    Function CheckRenreVo(code As String) As ExecutionResult
    Function Transpile(renreVo As String) As IEnumerable(Of String)
    Function GetStatements(renreVo As String, Optional sourceLocation As FileLocation = Nothing) As IEnumerable(Of IStatement)
    Function CreateEngineContext() As EngineContext
End Interface
