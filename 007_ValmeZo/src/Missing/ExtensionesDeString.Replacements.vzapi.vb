Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

''' <summary>
''' The form the actions and views call, text.ApplyReplacements(engine): the engine's replacements (its own, or its
''' environment's). With Strict Off the call bound to the (replacements) form and failed casting the engine.
''' </summary>
Public Module ExtensionesDeStringReplacements

    <Extension>
    Public Function ApplyReplacements(cadena As String, engine As ISharedContext) As String
        Return cadena.ApplyReplacements(CType(engine?.Replacements, IEnumerable(Of IReplacement)))
    End Function

End Module
