Imports System.Collections.Generic
Imports System.IO
Imports Sydadex.Sql.Replace
Imports Sydadex.Sql.GoldParser


Partial Friend MustInherit Class TemplateParser
    Inherits Parser

    ''' <summary>
    ''' Builds the parser from template text already in memory; unlike the file overload, this
    ''' one takes no replacement definitions.
    ''' </summary>
    Public Sub New(input As String, grammar As Grammar)
        MyBase.New(input, grammar)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Crono.Sql.TemplateParser"/> class
    ''' with a list of ordered files, an specified grammar, and, optionally, a set
    ''' of definitions (key-value pairs for template expansion).
    ''' </summary>
    ''' <param name="files">An ordered list of existing files, to process.</param>
    ''' <param name="grammar">The specified language grammar, necessary to parse the files.</param>
    ''' <param name="replacements">An optional set of template expansion definitions (key-value pairs).</param>
    Public Sub New(ByVal files As System.Collections.Generic.IEnumerable(Of System.IO.FileInfo), _
                   ByVal grammar As Sydadex.Sql.GoldParser.Grammar, _
                   ByVal replacements As System.Collections.Generic.IEnumerable(Of IReplacement))
        ' All file reading, ordering and expansion is left to the base Parser; this
        ' constructor does no work of its own.
        MyBase.New(files, grammar, replacements)
    End Sub

End Class
