' Runs an external executable as an engine action: the constructor resolves the statement's file
' name to an executable and keeps its arguments, and Invoke starts that file with them and waits.
Imports System.IO
Imports Sydadex.Sql

<SDL("CMD")>
<Category("Ejecución")>
Public Class CmdAction
    Inherits EngineAction
    Implements HiddenFeature

    Public Property [File] As FileInfo
    Public Property Arguments As IEnumerable(Of String)

    Public Sub New(cmd As CmdStatement)
        [File] = Files.FindExecutable(cmd.FileName)
        Arguments = cmd.Arguments
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        [File].StartAndWaitAction(Arguments, engine)
    End Sub

    End Class
