Imports System.IO

Namespace GoldParser

    Partial Friend Class Parser

        ''' <summary>
        ''' Parses the files one after another as one script, each read with the replacements applied;
        ''' every token keeps the file it came from in its Location.
        ''' </summary>
        Public Sub New(files As IEnumerable(Of FileInfo), grammar As Grammar, replacements As IEnumerable(Of IReplacement))
            Me.New(files.Select(Function(f) (If(replacements Is Nothing, f.ReadAllText, f.ReadAllText(replacements)), f)).ToList, grammar)
        End Sub

    End Class

End Namespace
