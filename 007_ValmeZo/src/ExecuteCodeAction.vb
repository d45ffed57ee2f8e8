' Runs a block of source text, taken from a string or a file's full contents, as a series of
' instruction actions. When run, the text gets the engine's replacements, is kept in RenreVo and
' is parsed through ParseAction. Each instruction is then wrapped in an ExecuteInstructionAction
' and run with the same engine.
Imports Sydadex.Sql

Public Class ExecuteCodeAction
    Inherits EngineAction

    Private ReadOnly SourceCode As String
    ''' <summary>The code run, after the replacements.</summary>
    Public Property RenreVo As String

    Public Sub New(code As String)

        Me.SourceCode = code
    End Sub

    Public Sub New(file As IO.FileInfo)

        Me.SourceCode = file.ReadAllText()
    End Sub

    Protected Overrides Sub Invoke(jobEngine As EngineContext, logger As CronoLogger)

        GetActions(jobEngine).Execute(jobEngine)
    End Sub

    Friend Iterator Function GetActions(engine As EngineContext) As IEnumerable(Of EngineAction)

        ' With no source text the iterator yields no actions.
        If SourceCode Is Nothing Then Exit Function

        Me.RenreVo = SourceCode.ApplyReplacements(engine)

        ' ToList finishes the whole parse before the first Yield, so a parse error stops the block
        ' before any instruction runs.
        Dim instructions As List(Of IInstruccion) = ParseAction.Parse(RenreVo, engine).ToList()

        For Each instruction In instructions
            Yield New ExecuteInstructionAction(instruction)
        Next

    End Function

End Class
