' Entry points that parse script text into instructions. Each call creates its own Context, so no
' parse state is shared between calls. The single-sentence helpers expect exactly one statement
' and cast it to SqlStm.
Imports System.Runtime.CompilerServices
Imports System.IO

Public Module ExtensionesParaParser

    <Extension>
    Friend Function ParseScript(renreVo As String) As IInstruccion
        Dim context = New Context
        Dim program = context.ParseScript(renreVo)
        Return program
    End Function

    <Extension>
    Friend Function ParseScript(renreVo As String, strategyfile As FileInfo) As IInstruccion
        Dim context = New Context(strategyfile)
        Dim program = context.ParseScript(renreVo)
        Return program
    End Function

    <Extension>
    Public Function ParseSingleSelect(renreVo As String, Optional cat As ICatalog = Nothing) As SelectStm

        ' The cast throws InvalidCastException when the text is not a SqlStm. A given catalog
        ' becomes the transpile context before the select is extracted.
        Dim sql = CType(renreVo.ToInstruction, SqlStm)
        If cat IsNot Nothing Then sql.TranspileContext = New SharedContext(cat)
        Dim result = sql.SentenciaSelect()
        Return result

    End Function

    <Extension>
    Friend Function ParseSingleSentence(renreVo As String) As SqlStm
        Dim context = New Context
        Dim program = context.ParseScript(renreVo)
        ' Single throws when the script holds zero statements or several, so this succeeds only
        ' for exactly one.
        Return CType(program.Items().Cast(Of ScriptNode).Single, SqlStm)
    End Function

    <Extension>
    Friend Function ParseInstructions(renreVo As String) As IEnumerable(Of ScriptNode)

        Dim context = New Context
        Dim program = context.ParseScript(renreVo)

        ' The cast is lazy, so each item is cast only as the caller enumerates it.
        Return program.Items().Cast(Of ScriptNode)

    End Function

    <Extension>
    Public Function IsValidSelect(RenreVo As String) As Boolean
        ' Returns True only for a single statement of type Union; any parse, count or cast failure
        ' gives False.
        Try
            Dim newsentence = RenreVo.ParseSingleSentence()
            Return (newsentence.Type = InstructionType.Union)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
