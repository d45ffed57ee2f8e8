' Parses SQL text into instructions as an engine action. Parse sets the text and calls Get, which
' runs the action through the engine, returns Result and clears it. Invoke first applies the
' engine's replacements and keeps that text in RenreVo, then parses it. On failure it logs the
' replaced text and rethrows.
Imports Sydadex.Sql

Public Class ParseAction
    Inherits EngineAction(Of IEnumerable(Of IInstruccion))

    Private Property RenreVoToParse As String
    ''' <summary>The text parsed, after the replacements.</summary>
    Public Property RenreVo As String

    Public Sub New()
    End Sub

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        Me.RenreVo = Me.RenreVoToParse.ApplyReplacements(engine)

        Try
            Me.Result = Me.RenreVo.ToInstructions(Nothing)
        Catch ex As Exception
            ' Logs the text after replacements, so the message shows exactly what the parser
            ' received.
            logger.WriteLine(String.Format(Language.Literals.ErrorParsingThisSentenceColonParameter, Me.RenreVo),
                             MessageStyle.Error)
            Throw
        End Try

    End Sub

    Public Overloads Shared Function Parse(sqlCode As String, engine As EngineContext) As IEnumerable(Of IInstruccion)

        Return New ParseAction With {.RenreVoToParse = sqlCode}.Get(engine)
    End Function

    Public Overloads Shared Function ParseSingle(sqlCode As String, engine As EngineContext) As IInstruccion

        ' Single throws unless the text parses to exactly one instruction.
        Return Parse(sqlCode, engine).Single()
    End Function

End Class
