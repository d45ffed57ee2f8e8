' Runs one parsed instruction. Query instructions go to ExecuteQueryAction.Execute, and any other
' SqlStm runs as an ExecuteNonQueryAction through the engine. Every other kind throws
' NotImplementedException. The shared Execute runs a list of instructions in order, one action
' each.
Imports Sydadex.Sql

Public Class ExecuteInstructionAction
    Inherits EngineAction

    Friend ReadOnly Instruction As IInstruccion

    Public Sub New(i As IInstruccion)

        Me.Instruction = i
    End Sub

    Protected Overrides Sub Invoke(jobEngine As EngineContext, logger As CronoLogger)

        Dim ei As IInstruccion = Me.Instruction

        ' The query test must come before the SqlStm test, because query instructions are cast to
        ' SqlStm too and would otherwise run as non-queries.
        If TypeOf ei Is IQueryInstruction Then
            ExecuteQueryAction.Execute(DirectCast(ei, SqlStm), jobEngine, Nothing)

        ElseIf TypeOf ei Is SqlStm Then

            'instruccion ejecutable normal
            jobEngine.Execute(New ExecuteNonQueryAction(DirectCast(ei, SqlStm)))
        Else

            Throw New NotImplementedException()
        End If

    End Sub

    Public Shared Sub Execute(instructions As IEnumerable(Of IInstruccion), jobEngine As EngineContext)

        For Each i As IInstruccion In instructions
            jobEngine.Execute(New ExecuteInstructionAction(i))
        Next

    End Sub

End Class
